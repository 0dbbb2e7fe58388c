' Maps one row of the SvcSalesPlan table, keyed by SalesPlanID, onto an in-memory object and back
' through ADODB and the shared G_objService connection. Property setters mark the object as edited
' through ChangeObjStatus. lObjStatus then decides whether SaveToDB issues the INSERT from
' GetInsertSQL, the UPDATE from GetUpdateSQL, or nothing. LoadFromDB, CopyFromDB and Delete use
' the held ID when given no key, and all rely on the private LoadDataFromDB to fill the fields.
' Failures return False and leave the reason in ErrorMessage.
Imports System.String
Imports System.Math
Imports System.Convert
Imports Microsoft.VisualBasic
Imports System.Double
Imports System.Single

Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysHelper
Imports CalvoBex.SysCommon
Imports ADODB

''' <summary>
''' Each instance holds one plan row; ID -1 with status stBrandNew means the object is not yet
''' stored in the database.
''' </summary>
Public Class SvcSalesPlan
    Inherits SysBaseCargo

#Region "  Define Variables "

    ''' <summary>
    ''' Drives SaveToDB: stBrandNew inserts, stUpdated updates, stUnchanged runs no SQL, and any
    ''' other value fails.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error texts are appended here rather than replaced, and ClearData does not reset it, so
    ''' after several failures it can hold more than one message.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means no database row; it is set from DB_GetInsertID after an insert and from the key
    ''' after a successful load.
    ''' </summary>
    Private lSalesPlanID As Int32
    Private lSalesPlanYear As Int32
    Private lSalesPlanMonth As Int32
    Private strSalesPlansessionNo As String
    Private cSalesPlanAmount As Decimal
    Private strSalesPlanMakingPersonNo As String
    Private dtSalesPlanMakingDate As Date
    Private strSalesPlanLastPersonNo As String
    Private dtSalesPlanLastDate As Date
    Private lvalidflag As Int32
    Private cSalesPlanMarginAcount As Decimal

#End Region

#Region "  Handle Service Object "

    ''' <summary>
    ''' Starts as an empty new object with ID -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()

    End Sub


    ''' <summary>
    ''' Stores the service only when its connection is open; a disconnected service is rejected and
    ''' G_objService keeps its previous value.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "  Define All Properties "

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' This setter bypasses ChangeObjStatus, so a caller can force any state, for example
            ' stUpdated to make SaveToDB run an UPDATE without editing a field.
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

    Public Property SalesPlanID() As Int32
        Get
            SalesPlanID = lSalesPlanID
        End Get
        Set(ByVal value As Int32)
            ' Unlike the data setters, changing the ID leaves the status alone; it only changes
            ' which row the next UPDATE, keyless load or keyless delete targets.
            lSalesPlanID = value
            '  @property-key@   '如果是自增字段ID，设置ID时应设置为这个样子.
        End Set
    End Property

    Public Property SalesPlanYear() As Int32
        Get
            SalesPlanYear = lSalesPlanYear
        End Get
        Set(ByVal value As Int32)
            ' Setters compare first, so assigning the value already held does not mark the object
            ' as updated; every data property below follows this pattern.
            If lSalesPlanYear <> value Then
                lSalesPlanYear = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanMonth() As Int32
        Get
            SalesPlanMonth = lSalesPlanMonth
        End Get
        Set(ByVal value As Int32)
            If lSalesPlanMonth <> value Then
                lSalesPlanMonth = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlansessionNo() As String
        Get
            SalesPlansessionNo = strSalesPlansessionNo
        End Get
        Set(ByVal value As String)
            If strSalesPlansessionNo <> value Then
                strSalesPlansessionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanAmount() As Decimal
        Get
            SalesPlanAmount = cSalesPlanAmount
        End Get
        Set(ByVal value As Decimal)
            If cSalesPlanAmount <> value Then
                cSalesPlanAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanMakingPersonNo() As String
        Get
            SalesPlanMakingPersonNo = strSalesPlanMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strSalesPlanMakingPersonNo <> value Then
                strSalesPlanMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanMakingDate() As Date
        Get
            SalesPlanMakingDate = dtSalesPlanMakingDate
        End Get
        Set(ByVal value As Date)
            If dtSalesPlanMakingDate <> value Then
                dtSalesPlanMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanLastPersonNo() As String
        Get
            SalesPlanLastPersonNo = strSalesPlanLastPersonNo
        End Get
        Set(ByVal value As String)
            If strSalesPlanLastPersonNo <> value Then
                strSalesPlanLastPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanLastDate() As Date
        Get
            SalesPlanLastDate = dtSalesPlanLastDate
        End Get
        Set(ByVal value As Date)
            If dtSalesPlanLastDate <> value Then
                dtSalesPlanLastDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property validflag() As Int32
        Get
            validflag = lvalidflag
        End Get
        Set(ByVal value As Int32)
            If lvalidflag <> value Then
                lvalidflag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesPlanMarginAcount() As Decimal
        Get
            SalesPlanMarginAcount = cSalesPlanMarginAcount
        End Get
        Set(ByVal value As Decimal)
            If cSalesPlanMarginAcount <> value Then
                cSalesPlanMarginAcount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "  Define Public Methods "

    ''' <summary>
    ''' Returns True only when the row for lKey was read, after which the ID is lKey and the status
    ''' is stUnchanged. With no argument it uses the held ID, so a new object (ID -1) returns False
    ''' at once and keeps its fields. A missing row or a closed connection jumps to L1, which clears
    ''' every field, sets the ID to -1 and the status to stBrandNew.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lSalesPlanID
        If lKey < 0 Then
            Return False
        End If

        Dim bErrorOccur As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lSalesPlanID = lKey
                ' Despite its name, this flag carries the success result returned below.
                bErrorOccur = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after a successful read, so freshly loaded values do not count as edits.
        lObjStatus = SysObjStatusConstants.stUnchanged
        Return bErrorOccur

L1:
        ' Clearing on failure leaves no half-loaded values tied to the old ID.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' After a True return the object holds row lKey's values with ID -1 and status stBrandNew, so
    ''' SaveToDB inserts a duplicate row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lSalesPlanID
        If lKey < 0 Then
            Return False
        End If

        ' If this row is already loaded and unedited, no reload is needed. As on the reload path,
        ' the ID is reset and the row marked new, so the next SaveToDB inserts a copy.
        If lKey = lSalesPlanID And lObjStatus = SysObjStatusConstants.stUnchanged Then
            lSalesPlanID = -1
            lObjStatus = SysObjStatusConstants.stBrandNew
            Return True
        End If

        ' If the load fails, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lSalesPlanID = -1
            lObjStatus = SysObjStatusConstants.stBrandNew
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Example: a loaded object whose SalesPlanAmount changes is stUpdated, so one UPDATE runs and
    ''' the status returns to stUnchanged; saving again runs no SQL and still returns True.
    ''' stDeleted, which nothing in this class sets, ends in the error branch.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.stBrandNew
                    strSQL = GetInsertSQL()
                    ' The database assigns the key; an ID of zero or below counts as a failed
                    ' insert, and the status stays stBrandNew, so a retry inserts again.
                    lSalesPlanID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSalesPlanID > 0 Then
                        lObjStatus = SysObjStatusConstants.stUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.stUpdated
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.stUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.stUnchanged
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Exit Function keeps the success path from falling into the L1 handler.
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes row lKey, or the held row when no key is given. The row is first read with
    ''' LoadDataFromDB, so a key with no row fails without running the DELETE and leaves the fields
    ''' as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lSalesPlanID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lSalesPlanID = lKey
        lObjStatus = SysObjStatusConstants.stUnchanged


        If G_objService.DB_IsConnect() Then
            Dim strDelSQL As String
            ' The key is an Int32, so concatenating it can add only digits and a minus sign to the
            ' statement.
            strDelSQL = "Delete From SvcSalesPlan Where SalesPlanID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strDelSQL, False) Then
                lObjStatus = SysObjStatusConstants.stBrandNew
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

        ' After a successful delete, every field is reset and the ID becomes -1, so the object can
        ' be reused as a new record.
        ClearData(False)
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

#Region "  Define Public Friend Methods "

    ''' <summary>
    ''' Fills the data fields from the row with key lKey but sets neither the ID nor the status;
    ''' callers do that. Returns False with the fields untouched when no row matches. A runtime
    ''' error midway can leave some fields already overwritten.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim rdoTmp As Recordset = Nothing
        rdoTmp = G_objService.DB_ExecSelectSQL("Select * From SvcSalesPlan Where SalesPlanID= " & lKey, False)
        ' EOF right after opening means the query matched no row.
        If rdoTmp.EOF Then
            LoadDataFromDB = False
            rdoTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        lSalesPlanYear = G_objService.SB_MyVal(rdoTmp.Fields("SalesPlanYear").Value)
        lSalesPlanMonth = G_objService.SB_MyVal(rdoTmp.Fields("SalesPlanMonth").Value)
        strSalesPlansessionNo = G_objService.SB_MyTrim(rdoTmp.Fields("SalesPlansessionNo").Value)
        cSalesPlanAmount = G_objService.SB_MyVal(rdoTmp.Fields("SalesPlanAmount").Value)
        strSalesPlanMakingPersonNo = G_objService.SB_MyTrim(rdoTmp.Fields("SalesPlanMakingPersonNo").Value)
        dtSalesPlanMakingDate = G_objService.DB_MyDate(rdoTmp.Fields("SalesPlanMakingDate").Value)
        strSalesPlanLastPersonNo = G_objService.SB_MyTrim(rdoTmp.Fields("SalesPlanLastPersonNo").Value)
        dtSalesPlanLastDate = G_objService.DB_MyDate(rdoTmp.Fields("SalesPlanLastDate").Value)
        lvalidflag = G_objService.SB_MyVal(rdoTmp.Fields("validflag").Value)
        cSalesPlanMarginAcount = G_objService.SB_MyVal(rdoTmp.Fields("SalesPlanMarginAcount").Value)
        rdoTmp.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, since the error may have
        ' come from the query itself.
        If Not rdoTmp Is Nothing AndAlso rdoTmp.State = ObjectStateEnum.adStateOpen Then rdoTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE covering every data column of the row whose key is lSalesPlanID. Strings
    ''' go through SB_FormatSQLString inside single quotes, dates are quoted as yyyy-MM-dd HH:mm:ss,
    ''' and numbers are appended bare; for example, month 3 yields SalesPlanMonth =3,. The last
    ''' column has no trailing comma, so the WHERE clause can follow.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strUpdateSQL As String
        strUpdateSQL = "Update SvcSalesPlan Set "
        strUpdateSQL = strUpdateSQL & "SalesPlanYear =" & lSalesPlanYear & ","
        strUpdateSQL = strUpdateSQL & "SalesPlanMonth =" & lSalesPlanMonth & ","
        strUpdateSQL = strUpdateSQL & "SalesPlansessionNo ='" & G_objService.SB_FormatSQLString(strSalesPlansessionNo) & "',"
        strUpdateSQL = strUpdateSQL & "SalesPlanAmount =" & cSalesPlanAmount & ","
        strUpdateSQL = strUpdateSQL & "SalesPlanMakingPersonNo ='" & G_objService.SB_FormatSQLString(strSalesPlanMakingPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "SalesPlanMakingDate ='" & Format(dtSalesPlanMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "SalesPlanLastPersonNo ='" & G_objService.SB_FormatSQLString(strSalesPlanLastPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "SalesPlanLastDate ='" & Format(dtSalesPlanLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "validflag =" & lvalidflag & ","
        strUpdateSQL = strUpdateSQL & "SalesPlanMarginAcount =" & cSalesPlanMarginAcount & ""
        strUpdateSQL = strUpdateSQL & " Where SalesPlanID =" & lSalesPlanID
        GetUpdateSQL = strUpdateSQL
    End Function

    ''' <summary>
    ''' Columns and values follow the same order and formatting as GetUpdateSQL; SalesPlanID is left
    ''' out because SaveToDB reads the new key back from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strInsertSQL As String
        strInsertSQL = "Insert Into SvcSalesPlan ("
        strInsertSQL = strInsertSQL & "SalesPlanYear,"
        strInsertSQL = strInsertSQL & "SalesPlanMonth,"
        strInsertSQL = strInsertSQL & "SalesPlansessionNo,"
        strInsertSQL = strInsertSQL & "SalesPlanAmount,"
        strInsertSQL = strInsertSQL & "SalesPlanMakingPersonNo,"
        strInsertSQL = strInsertSQL & "SalesPlanMakingDate,"
        strInsertSQL = strInsertSQL & "SalesPlanLastPersonNo,"
        strInsertSQL = strInsertSQL & "SalesPlanLastDate,"
        strInsertSQL = strInsertSQL & "validflag,"
        strInsertSQL = strInsertSQL & "SalesPlanMarginAcount"
        strInsertSQL = strInsertSQL & ") Values("
        strInsertSQL = strInsertSQL & lSalesPlanYear & ","
        strInsertSQL = strInsertSQL & lSalesPlanMonth & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalesPlansessionNo) & "',"
        strInsertSQL = strInsertSQL & cSalesPlanAmount & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalesPlanMakingPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtSalesPlanMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSalesPlanLastPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtSalesPlanLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & lvalidflag & ","
        strInsertSQL = strInsertSQL & cSalesPlanMarginAcount & ""
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL
        ' The statement is also passed to Sys_WriteDebug under the tag sql; the return value is
        ' already assigned, so logging does not alter it.
        G_objService.Sys_WriteDebug("sql", GetInsertSQL)
    End Function

    ''' <summary>
    ''' Resets every data field, sets the ID to -1 and the status to stBrandNew, and leaves the
    ''' error message as it is; the failure paths, Delete and the constructor all rely on this
    ''' state.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.stBrandNew
        lSalesPlanID = -1
        lSalesPlanYear = 0
        lSalesPlanMonth = 0
        strSalesPlansessionNo = ""
        cSalesPlanAmount = 0.0
        strSalesPlanMakingPersonNo = ""
        ' The dates are converted from a fixed string, so a cleared object saved as is writes that
        ' date rather than an empty value.
        dtSalesPlanMakingDate = "1900-01-01"
        strSalesPlanLastPersonNo = ""
        dtSalesPlanLastDate = "1900-01-01"
        lvalidflag = 0
        cSalesPlanMarginAcount = 0.0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. Only stUnchanged moves, to stUpdated;
    ''' stBrandNew must stay so SaveToDB still inserts, and stUpdated and stDeleted are left as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '  @object-status-change@   '状态在创建(新增)或更新(编辑)之间转化.
        Select Case lObjStatus
            Case SysObjStatusConstants.stUnchanged
                lObjStatus = SysObjStatusConstants.stUpdated
            Case SysObjStatusConstants.stUpdated
            Case SysObjStatusConstants.stBrandNew
                '如果一旦不是新的就不恢复新的状态,那它就保持它以前的状态
            Case SysObjStatusConstants.stDeleted
        End Select

    End Sub

#End Region

End Class
