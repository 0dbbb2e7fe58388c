Imports System.Math
Public Class SvcInvoAcc
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Starts every instance in Init status with all three IDs at -1, so the first SaveToDB inserts
    ''' a new row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the server only when it reports a live connection; on False any earlier service stays
    ''' in place. The load, save and delete methods all go through G_objService, so this must
    ''' succeed before they are called.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Drives SaveToDB: Init inserts, Edit updates, and Copy means the object matches its row. Any
    ''' other value, New included, makes the save fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Assigning here skips ChangeObjStatus, so a caller can force any status directly.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Private lInvoAccID As Integer
    ''' <summary>
    ''' Unlike the other two setters, changing the ID does not mark the object as edited.
    ''' </summary>
    Public Property InvoAccID() As Integer
        Get
            Return lInvoAccID
        End Get
        Set(ByVal value As Integer)
            lInvoAccID = value
        End Set
    End Property
    Private lAccountID As Integer
    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal value As Integer)
            ' The early exit keeps an unchanged value from turning a saved (Copy) object into Edit
            ' and causing a needless UPDATE.
            If lAccountID = value Then Exit Property
            lAccountID = value
            Call ChangeObjStatus()
        End Set
    End Property
    Private lInvoiceID As Integer
    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal value As Integer)
            If lInvoiceID = value Then Exit Property
            lInvoiceID = value
            Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' With no argument the current InvoAccID is used; a cleared object holds -1, so both checks
    ''' fail and nothing is read. A successful load leaves status Edit, not Copy, so an immediate
    ''' SaveToDB writes an UPDATE even when nothing changed.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInvoAccID
        If lKey < 0 Then Return False
        If Me.LoadDataFromDB(lKey) = True Then
            lInvoAccID = lKey
            lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEdit, CalvoBex.SysConst.SysObjStatusConstants)
            Return True
        Else
            ' A failed load wipes the object back to Init with -1 IDs, so a later save would
            ' insert rather than update.
            Call ClearData(False)
            Return False
        End If
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInvoAccID
        If lKey < 0 Then Return False
        ' A repeat copy right after a save does not reload: as on the reload path, it drops the ID
        ' and resets the status to Init, so the next save inserts another row with the same
        ' AccountID and InvoiceID.
        If lKey = lInvoAccID And lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusCopy, CalvoBex.SysConst.SysObjStatusConstants) Then
            lInvoAccID = -1
            lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit, CalvoBex.SysConst.SysObjStatusConstants)
            Return True
        End If
        ' After loading, the ID is dropped and status set to Init, which turns the object into a
        ' template whose next SaveToDB inserts a fresh row with the same AccountID and InvoiceID.
        If LoadFromDB(lKey) = True Then
            lInvoAccID = -1
            lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit, CalvoBex.SysConst.SysObjStatusConstants)
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit
                    strSQL = GetInsertSQL()
                    ' The key returned by the insert becomes InvoAccID; any value of zero or below
                    ' counts as failure.
                    lInvoAccID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInvoAccID > 0 Then
                        ' Copy marks the object as matching its row, so repeating SaveToDB does
                        ' nothing until a field setter moves it to Edit.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusCopy
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusCopy
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusCopy
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = Me.lInvoAccID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' Reading the row first confirms that it exists; it also copies that row's AccountID and
        ' InvoiceID into this object.
        If Me.LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        strSQL = "Delete From SvcInvoAcc Where InvoAccID= " & CStr(lKey)
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' Resets to Init with -1 IDs after the row is gone, so saving this object again
                ' would insert a new row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit
                Call Me.ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Fills only AccountID and InvoiceID, writing the fields directly so ChangeObjStatus is not
    ''' triggered; callers set the ID and status themselves. Errors are logged through
    ''' Sys_WriteDebug and reported as False, the same result as a missing row.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objDT As DataTable
        Dim strSQL As String
        Try
            strSQL = "Select * From SvcInvoAcc Where InvoAccID= " & CStr(lKey)
            objDT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objDT Is Nothing Then Return False
            If objDT.Rows.Count = 0 Then Return False
            lAccountID = CInt(Me.G_objService.SB_MyVal(objDT.Rows(0)("AccountID")))
            lInvoiceID = CInt(Me.G_objService.SB_MyVal(objDT.Rows(0)("InvoiceID")))
            Return True
        Catch ex As Exception
            Call Me.G_objService.Sys_WriteDebug("SvcInvoAcc.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' With AccountID 12, InvoiceID 34 and InvoAccID 7 this yields "Update SvcInvoAcc Set AccountID
    ''' =12,InvoiceID =34 Where InvoAccID =7"; the values are integers, so they need no quoting.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcInvoAcc Set "
        strSQL = strSQL & "AccountID =" & CStr(lAccountID) & ","
        strSQL = strSQL & "InvoiceID =" & CStr(lInvoiceID) & ""
        strSQL = strSQL & " Where InvoAccID =" & CStr(lInvoAccID)
        Return strSQL
    End Function
    ''' <summary>
    ''' With AccountID 12 and InvoiceID 34 this yields "Insert Into SvcInvoAcc (AccountID,InvoiceID)
    ''' Values(12,34)". InvoAccID is not listed, and SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcInvoAcc ("
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "InvoiceID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lAccountID) & ","
        strSQL = strSQL & CStr(lInvoiceID) & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit, CalvoBex.SysConst.SysObjStatusConstants)
        ' -1 is the "no row" marker that LoadFromDB, CopyFromDB and Delete test for when called
        ' without a key.
        lInvoAccID = -1
        lAccountID = -1
        lInvoiceID = -1
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Only a Copy object changes, to Edit, so the next SaveToDB updates the row. Init still
    ''' inserts, Edit stays Edit, and New is left alone.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusInit
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusCopy
                lObjStatus = CType(CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEdit, CalvoBex.SysConst.SysObjStatusConstants)
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEdit
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        End Select
    End Sub

End Class
