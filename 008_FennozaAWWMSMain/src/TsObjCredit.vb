' Holds one row of the TsObjCredit table in memory and moves it between the object and the
' database through the service passed to SetService. LoadFromDB fills the fields and marks the
' object SYS_IS_NEW_EXIST. Property setters that see a real change move that state to
' SYS_IS_OLD_Modify through ChangeObjStatus, and SaveToDB then picks insert, update or nothing
' from the state. A new or cleared object sits in SYS_IS_NEW_Duplicate with ID -1, so saving it
' inserts a row and takes the returned ID. Approval is done by MakeConfirm and MakeConfirmCancel
' on a separately loaded instance, and Delete refuses rows whose ConfirmFlag is above zero.
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsObjCredit
    Inherits SysBaseCargo

    '===( Local Variables )===
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set or extended by whichever method failed. ClearData does not reset it, and the error paths
    ''' append ErrorToString() to what is already there, so text from earlier failures can remain.
    ''' </summary>
    Private strErrorMsg As String


    '=========( TsObjCredit Propery Variables )===========
    Private lTsObjCreditID As Integer
    Private strCustomerNo As String
    Private cCreditAmount As Decimal
    Private lCreditCurrType As Integer
    Private lCreditPayMode As Integer
    Private strNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    '#######################################################
    '#########   Methods For all Porperty
    '#######################################################
    Public Function SetService(objSvc As SysServer) As Boolean
        ' When objSvc reports no connection, the previously stored service is kept and False is
        ' returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '##############################################################
    '#########  Properties for Define this Class's Behavior
    '##############################################################
    '=======( Base Properties - 基本属性 )==========
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force
            ' SaveToDB into an insert, an update or a no-op.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '-----( This Class's Propeties )--------
    Public Property TsObjCreditID() As Integer
        Get
            Return lTsObjCreditID
        End Get
        Set(ByVal vNewValue As Integer)
            ' Unlike the other setters, this one does not touch the status. Changing the ID of a
            ' loaded record and then saving it sends an update aimed at the new ID.
            lTsObjCreditID = vNewValue
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerNo = vNewValue Then Exit Property
            strCustomerNo = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CreditAmount() As Decimal
        Get
            Return cCreditAmount
        End Get
        Set(ByVal vNewValue As Decimal)
            ' Setters compare first, so assigning the same value leaves a loaded record unchanged
            ' and SaveToDB skips it.
            If cCreditAmount = vNewValue Then Exit Property
            cCreditAmount = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' A real change moves a loaded record to SYS_IS_OLD_Modify, so SaveToDB writes it.
    ''' </summary>
    Public Property CreditCurrType() As Integer
        Get
            Return lCreditCurrType
        End Get
        Set(ByVal vNewValue As Integer)
            If lCreditCurrType = vNewValue Then Exit Property
            lCreditCurrType = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property


    ''' <summary>
    ''' This setter does not call ChangeObjStatus. Approval should go through MakeConfirm and
    ''' MakeConfirmCancel, which write the flag directly.
    ''' </summary>
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal vNewValue As Integer)
            lConfirmFlag = vNewValue
        End Set
    End Property

    Public Property CreditPayMode() As String
        Get
            Return lCreditPayMode
        End Get
        Set(ByVal vNewValue As String)
            If lCreditPayMode = vNewValue Then Exit Property
            lCreditPayMode = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal vNewValue As String)
            If strNote = vNewValue Then Exit Property
            strNote = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtMakingDate = vNewValue Then Exit Property
            dtMakingDate = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtConfirmDate = vNewValue Then Exit Property
            dtConfirmDate = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strMakingPersonNo = vNewValue Then Exit Property
            strMakingPersonNo = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal vNewValue As Date)
            ' The value set here stays in memory only, because GetUpdateSQL and GetInsertSQL write
            ' the current time to the LatestDate column instead.
            If dtLatestDate = vNewValue Then Exit Property
            dtLatestDate = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strLatestPersonNo = vNewValue Then Exit Property
            strLatestPersonNo = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strConfirmPersonNo = vNewValue Then Exit Property
            strConfirmPersonNo = vNewValue
            Call ChangeObjStatus()
        End Set
    End Property

    '##############################################################
    '########   Methods for Manage Database IO for TsObjCredit
    '##############################################################
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears the object and returns False.
        On Error GoTo L1

        ' A negative argument means the default -1 was passed, so the object's own ID is used. A
        ' cleared object has ID -1 and returns False here without setting a message.
        If lKey < 0 Then
            lKey = Me.lTsObjCreditID
        End If

        If lKey < 0 Then
            Return False
        End If

        Dim blnRestore As Boolean = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                Me.lTsObjCreditID = lKey
                blnRestore = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Freshly loaded data counts as unchanged, so a SaveToDB right after loading writes
        ' nothing.
        Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_EXIST

        Return blnRestore

L1:
        ' A failed load leaves a blank object in SYS_IS_NEW_Duplicate with ID -1, not the data it
        ' held before.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = Me.lTsObjCreditID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' The record is already loaded under this key, so there is no reload. Dropping the ID and
        ' switching the status makes the next SaveToDB insert a new row with the same field values.
        If lKey = Me.lTsObjCreditID And Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_EXIST Then
            Me.lTsObjCreditID = -1
            Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_Duplicate
            Return True
        End If

        ' On failure, LoadFromDB has already cleared the object.
        If Not LoadFromDB(lKey) Then
            Return False
        End If

        ' This is the same end state as the shortcut above, reached after a fresh load from the
        ' database.
        Me.lTsObjCreditID = -1

        Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_Duplicate

        Return True
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case Me.lObjStatus
                Case SysObjStatusConstants.SYS_IS_NEW_Duplicate
                    Dim strInsertSQL As String
                    strInsertSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. A value above zero
                    ' counts as success and becomes this object's ID; for example, 57 makes
                    ' TsObjCreditID 57 and the state SYS_IS_NEW_EXIST.
                    Me.lTsObjCreditID = G_objService.DB_GetInsertID(strInsertSQL, False)
                    If Me.lTsObjCreditID > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_EXIST
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Reached only after a setter changed a loaded record, or after ObjStatus was set
                ' directly.
                Case SysObjStatusConstants.SYS_IS_OLD_Modify
                    Dim strUpdateSQL As String
                    strUpdateSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strUpdateSQL, False) Then
                        Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_EXIST
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the load or the last save, so no statement runs.
                Case SysObjStatusConstants.SYS_IS_NEW_EXIST
                    Return True
                ' SYS_IS_OLD_Delete and any other status end here as an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

L1:
        ' Unlike LoadFromDB, a failure here keeps the field values and the status, so the same
        ' save can be tried again.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除一个记录
        On Error GoTo L1

        ' A negative key falls back to the object's own ID. A cleared object therefore gets the
        ' "enter a number" message and returns False.
        If lKey < 0 Then
            lKey = Me.lTsObjCreditID
        End If
        If lKey < 0 Then
            Dim blnResult As Boolean = False
            strErrorMsg = "请输入编号!"
            Return blnResult
        End If
        Dim strDelSQL As String

        Dim blnResult1 As Boolean = False

        If G_objService.DB_IsConnect Then
            ' The guard runs on a separate instance so that this object's fields stay as they are
            ' until the delete succeeds. If that load fails, the confirmation check is skipped and
            ' the delete statement still runs.
            Dim oCredit As New TsObjCredit
            oCredit.SetService(G_objService)
            If oCredit.LoadFromDB(lKey) Then
                If Not SubCheckDelete(oCredit) Then
                    Return False
                End If
            End If

            strDelSQL = "Delete From TsObjCredit Where TsObjCreditID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strDelSQL, False) Then
                Me.lObjStatus = SysObjStatusConstants.SYS_IS_NEW_Duplicate
                blnResult1 = True
                ' The customer number comes from the instance loaded before the delete. It is an
                ' empty string when that load failed, because a failed load clears the instance.
                Call SubCheckTotalCredit(oCredit.CustomerNo)
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            blnResult1 = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete this object is blanked, even when lKey named a different row
        ' than the one it held.
        Call ClearData()

        Return blnResult1

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '##############################################################
    '####   Method for Managing internal Database functions
    '##############################################################
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rs As ADODB.Recordset
        Dim blnResult As Boolean

        ' Only the row with this key is selected. If no row comes back, the function returns False
        ' without changing any field.
        rs = G_objService.DB_ExecSelectSQL("Select * From TsObjCredit Where TsObjCreditID = " & lKey, False)

        '-----( 检查指定的编号 )----------
        If rs.EOF Then
            blnResult = False
            rs.Close()
            Exit Function
        Else
            blnResult = True
        End If

        '-----( Load Data - 装入数据 )--------
        Me.lTsObjCreditID = G_objService.SB_MyVal(rs.Fields("TsObjCreditID").Value)
        strCustomerNo = G_objService.SB_MyTrim(rs.Fields("CustomerNo").Value)
        cCreditAmount = G_objService.SB_MyVal(rs.Fields("CreditAmount").Value)
        lConfirmFlag = G_objService.SB_MyVal(rs.Fields("ConfirmFlag").Value)
        lCreditCurrType = G_objService.SB_MyVal(rs.Fields("CreditCurrType").Value)
        lCreditPayMode = G_objService.SB_MyVal(rs.Fields("CreditPayMode").Value)
        strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        dtConfirmDate = G_objService.DB_MyDate(rs.Fields("ConfirmDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rs.Fields("LatestPersonNo").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rs.Fields("ConfirmPersonNo").Value)
        rs.Close()

        Return blnResult

L0:
        ' An error part way through the load can leave some fields filled; LoadFromDB then calls
        ' ClearData to blank them.
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every data column of the row keyed by lTsObjCreditID.
    ''' Strings pass through SB_FormatSQLString and are quoted, numbers are concatenated as they
    ''' are, and dates become yyyy-MM-dd HH:mm:ss text. For example, with a dot as the decimal
    ''' separator an amount of 1500.5 gives CreditAmount=1500.5, and the cleared making date gives
    ''' MakingDate='1900-01-01 00:00:00'.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsObjCredit Set "
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CreditAmount=" & cCreditAmount & ","
        strSQL = strSQL & "CreditCurrType=" & lCreditCurrType & ","
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "CreditPayMode=" & lCreditPayMode & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        strSQL = strSQL & " Where TsObjCreditID=" & lTsObjCreditID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list follow the same order, so a new column must go at the
    ''' same position in both halves. TsObjCreditID is left out; its value comes back from
    ''' DB_GetInsertID in SaveToDB.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsObjCredit ("
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CreditAmount,"
        strSQL = strSQL & "CreditCurrType,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "CreditPayMode,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "ConfirmPersonNo"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "" & cCreditAmount & ","
        strSQL = strSQL & "" & lCreditCurrType & ","
        strSQL = strSQL & "" & lConfirmFlag & ","
        strSQL = strSQL & "" & lCreditPayMode & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '===( Default New. )===============================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' This is the new-record state used by the constructor and by failed loads: ID -1, empty
        ' strings, zero numbers and 1900-01-01 for every date.
        lObjStatus = SysObjStatusConstants.SYS_IS_NEW_Duplicate
        lTsObjCreditID = -1
        strCustomerNo = ""
        cCreditAmount = 0D
        lCreditCurrType = 0
        lConfirmFlag = 0
        lCreditPayMode = 0
        strNote = ""
        dtMakingDate = CDate("1900-01-01")
        dtConfirmDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strConfirmPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded, unchanged record moves to SYS_IS_OLD_Modify. A new record stays
    ''' SYS_IS_NEW_Duplicate so it is still inserted, and the other states stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_IS_NEW_Duplicate
            Case SysObjStatusConstants.SYS_IS_OLD_Modify
            Case SysObjStatusConstants.SYS_IS_NEW_EXIST
                lObjStatus = SysObjStatusConstants.SYS_IS_OLD_Modify
            Case SysObjStatusConstants.SYS_IS_OLD_Delete
        End Select
    End Sub

    '--------------
    Public Function MakeConfirm(ByVal lMyTsObjCreditID As Integer) As Boolean
        ' The record is read into a separate instance so the check uses the ConfirmFlag currently
        ' stored in the database, not the value this object may hold.
        Dim oPrjProduct As New TsObjCredit
        oPrjProduct.SetService(G_objService)
        If oPrjProduct.LoadFromDB(lMyTsObjCreditID) Then
            If oPrjProduct.ConfirmFlag = 0 Then
                Dim strConfirmSQL As String
                ' The confirm time comes from the database server's GetDate(), and the confirming
                ' person comes from service parameter 101 passed through SB_FormatSQLString.
                strConfirmSQL = "Update TsObjCredit Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where TsObjCreditID=" & lMyTsObjCreditID
                ' Only the database row changes. An instance already holding this record keeps its
                ' old confirm fields, and if it is later saved as modified, its UPDATE writes
                ' those old values back.
                Return G_objService.DB_ExecUpdateSQL(strConfirmSQL, False)
            Else
                Me.strErrorMsg = "此记录已审核，不可重复操作!"
                Return False
            End If
        Else
            Me.strErrorMsg = oPrjProduct.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' Mirrors MakeConfirm but acts only when the stored flag is exactly 1. It resets the date and
    ''' the person to the same values ClearData uses.
    ''' </summary>
    Public Function MakeConfirmCancel(ByVal lMyTsObjCreditID As Integer) As Boolean
        Dim oPrjProduct As New TsObjCredit
        oPrjProduct.SetService(G_objService)
        If oPrjProduct.LoadFromDB(lMyTsObjCreditID) Then
            ' A flag such as 2 can be neither confirmed nor cancelled by these two methods, yet
            ' SubCheckDelete still treats it as confirmed.
            If oPrjProduct.ConfirmFlag = 1 Then
                Dim strConfirmSQL As String
                strConfirmSQL = "Update TsObjCredit Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where TsObjCreditID=" & lMyTsObjCreditID
                Return G_objService.DB_ExecUpdateSQL(strConfirmSQL, False)
            Else
                Me.strErrorMsg = "此记录未审核，不可取消!"
                Return False
            End If
        Else
            Me.strErrorMsg = oPrjProduct.ErrorMessage
            Return False
        End If
    End Function

    Private Function SubCheckDelete(oMatPrice As TsMatPrice) As Boolean
        If oMatPrice.ConfirmFlag > 0 Then
            strErrorMsg = "此数据已审核，不可删除!"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Any ConfirmFlag above zero blocks deletion and leaves the message in strErrorMsg for
    ''' Delete's caller.
    ''' </summary>
    Private Function SubCheckDelete(oCredit As TsObjCredit) As Boolean
        If oCredit.ConfirmFlag > 0 Then
            strErrorMsg = "此数据已审核，不可删除!"
            Return False
        End If

        Return True
    End Function

    Private Sub SubCheckTotalCredit(ByVal strObjectNo As String)

    End Sub

End Class
