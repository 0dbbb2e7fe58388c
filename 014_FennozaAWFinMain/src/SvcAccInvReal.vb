' Stores one row of the SvcAccInvReal table, which pairs an account id with an invoice id and
' records the creator and creation time. lObjStatus decides what SaveToDB does: New inserts,
' Modified updates and ReadOnly writes nothing. LoadFromDB fills the fields and marks the object
' ReadOnly. After that, a real change through a data-column setter calls ChangeObjStatus, which
' moves ReadOnly to Modified. Every database method goes through G_objService, which SetService
' assigns only when given a connected SysServer. Failures return False and append text to
' strErrorMsg.
Imports CalvoBex

Public Class SvcAccInvReal
    Inherits SysBaseCargo

#Region "变量"

    ''' <summary>
    ''' Drives SaveToDB. ClearData sets it to New, successful loads and saves set it to ReadOnly,
    ''' and ChangeObjStatus moves ReadOnly to Modified.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants    '读写状态
    Dim strErrorMsg As String                           '错误信息
    ''' <summary>
    ''' -1 means no stored row yet. After an insert it holds the id returned by DB_GetInsertID.
    ''' </summary>
    Dim lAccInvRealID As Integer               'ID 
    Dim lAccountId As Integer                  '账户 
    Dim lInvoiceId As Integer                  '账单 
    Dim strMakingPersonNo As String                     '创建人员ID 
    Dim dtMakingDate As DateTime                        '创建时间 
#End Region
#Region "Constructor"
    ''' <summary>
    ''' A fresh object starts as New, with every id at -1 and an empty creator.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
#End Region

#Region "设定Service"
    ''' <summary>
    ''' If the server is not connected, the previously assigned service stays in place and the
    ''' caller gets False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            Me.G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "属性"
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' Assigns directly and bypasses ChangeObjStatus, so a caller can force any status,
            ' such as Modified, to make SaveToDB issue an update.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property

    ''' <summary>
    ''' The database methods append to this text and never reset it, so messages from earlier
    ''' failures remain until a caller clears it.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property
#Region "列-AccInvRealID"
    ''' <summary>
    ''' Does not touch the status. Setting a key and then saving in the Modified state updates the
    ''' row with that key.
    ''' </summary>
    Public Property AccInvRealID() As Integer
        Get
            Return lAccInvRealID
        End Get
        Set(ByVal value As Integer)
            lAccInvRealID = value
        End Set
    End Property
#End Region
#Region "列-账户"
    Public Property AccountId() As Integer
        Get
            Return lAccountId
        End Get
        Set(ByVal value As Integer)
            ' Only a different value calls ChangeObjStatus, so assigning the current value keeps a
            ' loaded object ReadOnly and SaveToDB skips the write. InvoiceId, MakingPersonNo and
            ' MakingDate follow the same rule.
            If lAccountId <> value Then
                lAccountId = value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region
#Region "列-账单"
    Public Property InvoiceId() As Integer
        Get
            Return lInvoiceId
        End Get
        Set(ByVal value As Integer)
            If lInvoiceId <> value Then
                lInvoiceId = value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region
#Region "列-创建人员ID"
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region
#Region "列-创建时间"
    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As DateTime)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region
#Region "加载,保存"

    ''' <summary>
    ''' The key defaults to the current id. For a new object, whose id is -1, LoadFromDB() returns
    ''' False at once without querying or touching strErrorMsg. Any later failure clears the object
    ''' back to New and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bolSuccess As Boolean

        ' The second test catches the case where the current id is also negative.
        If lKey < 0 Then lKey = lAccInvRealID
        If lKey < 0 Then
            Return False
        End If

        bolSuccess = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lAccInvRealID = lKey
                bolSuccess = True
            Else
                ' No matching row: the object is cleared at L1 and the method returns False.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking the object ReadOnly means later setter changes become Modified and are saved
        ' with an UPDATE.
        lObjStatus = SysConst.SysObjStatusConstants.enuReadOnly
        Return bolSuccess

' Reached by explicit GoTo and also by any runtime error through On Error GoTo L1.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new record. If that key is already loaded and
    ''' unchanged (ReadOnly), only the status flips to New. Otherwise the row is reloaded, which
    ''' discards in-memory edits, and the id is reset to -1, so the next SaveToDB inserts a copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lAccInvRealID
        If lKey < 0 Then
            Return False
        End If

        ' A Modified object with the same key does not take this shortcut and is reloaded from the
        ' database.
        If lKey = lAccInvRealID And lObjStatus = SysConst.SysObjStatusConstants.enuReadOnly Then
            lObjStatus = SysConst.SysObjStatusConstants.enuNew
            Return True
        Else
            If LoadFromDB(lKey) = True Then
                lAccInvRealID = -1
                lObjStatus = SysConst.SysObjStatusConstants.enuNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes according to lObjStatus and returns True when the row is stored or there was nothing
    ''' to write.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bolSuccess As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.enuNew
                    strSQL = GetInsertSQL()
                    ' A returned id above 0 counts as success. Otherwise the status stays New and
                    ' the error path runs.
                    lAccInvRealID = G_objService.DB_GetInsertID(strSQL)
                    If lAccInvRealID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.enuReadOnly
                        bolSuccess = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.enuModified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.enuReadOnly
                        bolSuccess = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so nothing is written.
                Case SysConst.SysObjStatusConstants.enuReadOnly
                    bolSuccess = True
                ' This also covers Deleted, so saving right after a failed Delete reports a status
                ' error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bolSuccess
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key defaults to the current id. A different key deletes that row, but this object is
    ''' still cleared afterwards.
    ''' </summary>
    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lAccInvRealID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Dim bolSuccess As Boolean = False

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' The key is an Integer, so it is concatenated without quotes.
            strSQL = "Delete From SvcAccInvReal Where AccInvRealID= " & Str(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.enuDeleted
                bolSuccess = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bolSuccess = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Runs after the Deleted status is set and resets it to New, so a successful Delete leaves
        ' a New object with all ids at -1.
        ClearData()
        Return bolSuccess

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row with the given key into the fields and returns False when no row matches.
    ''' Column values pass through the service's conversion helpers before assignment.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim bolSuccess As Boolean
        Dim rst As ADODB.Recordset
        rst = G_objService.DB_ExecSelectSQL("Select * From SvcAccInvReal Where AccInvRealID = " & Str(lKey))
        ' Exit Function returns the Boolean default, which is False.
        If rst.EOF = True Then
            bolSuccess = False
            rst.Close()
            Exit Function
        End If
        bolSuccess = True

        lAccInvRealID = G_objService.SB_MyVal(rst.Fields("AccInvRealID").Value)
        lAccountId = G_objService.SB_MyVal(rst.Fields("AccountId").Value)
        lInvoiceId = G_objService.SB_MyVal(rst.Fields("InvoiceId").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rst.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rst.Fields("MakingDate").Value)
        rst.Close()

        Return bolSuccess
L0:
        ' The error may occur before rst is assigned or after it is closed, so it is closed only
        ' when it exists and is still open.
        If Not rst Is Nothing AndAlso rst.State = ADODB.ObjectStateEnum.adStateOpen Then rst.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes all four data columns for the current id. For example, with
    ''' AccountId 12, InvoiceId 34 and id 7 the result is "Update SvcAccInvReal Set
    ''' AccountId=12,InvoiceId=34,MakingPersonNo='…',MakingDate='…' Where AccInvRealID=7". The text
    ''' passes through SB_FormatSQLString, and the date is written as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcAccInvReal Set "
        strSQL = strSQL & "AccountId=" & lAccountId & ","
        strSQL = strSQL & "InvoiceId=" & lInvoiceId & ","
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where AccInvRealID=" & lAccInvRealID
        Return (strSQL)
    End Function

    ''' <summary>
    ''' AccInvRealID is left out so the database assigns it. The value list must keep the same order
    ''' as the column list.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcAccInvReal ("
        strSQL = strSQL & "AccountId" & ","
        strSQL = strSQL & "InvoiceId" & ","
        strSQL = strSQL & "MakingPersonNo" & ","
        strSQL = strSQL & "MakingDate"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lAccountId & ","
        strSQL = strSQL & lInvoiceId & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        Return (strSQL)
    End Function

    ''' <summary>
    ''' Resets the object to the New state. Unset account and invoice ids stay -1 and are written
    ''' that way if the object is inserted.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.enuNew
        lAccInvRealID = -1
        lAccountId = -1
        lInvoiceId = -1
        strMakingPersonNo = ""
        ' The string is converted to a DateTime. This base date is what a cleared record saves as
        ' its creation time.
        dtMakingDate = "1900-01-01"
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only ReadOnly changes, becoming Modified. New stays New so the pending insert is kept, and
    ''' Modified and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.enuNew

            Case SysConst.SysObjStatusConstants.enuModified

            Case SysConst.SysObjStatusConstants.enuReadOnly
                lObjStatus = SysConst.SysObjStatusConstants.enuModified

            Case SysConst.SysObjStatusConstants.enuDeleted

        End Select
    End Sub

#End Region

End Class
