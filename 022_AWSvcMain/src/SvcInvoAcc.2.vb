' Maps one row of the SvcInvoAcc table, an AccountID paired with an InvoiceID, onto an object
' whose status decides what SaveToDB writes. SetService must first supply a connected SysServer,
' used through G_objService by every query. The two data setters move a Saved object to Modify.
' LoadFromDB fills the fields and marks them Saved, CopyFromDB makes an unsaved copy, and Delete
' removes a row and resets the object. Failures return False and record their text in
' ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcInvoAcc
Inherits SysBaseCargo

    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, with -1 meaning no row. It is filled from DB_GetInsertID after an insert and used
    ''' in the WHERE clause of updates.
    ''' </summary>
    Private lInvoAccID As Integer
    Private lAccountID As Integer
    Private lInvoiceID As Integer

#Region "Public Function"

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The server is stored only if it reports a live connection; otherwise the previous
    ''' G_objService is kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the ID does not call ChangeObjStatus, so a Saved object stays Saved.
    ''' </summary>
    Public Property InvoAccID() As Integer
        Get
            Return lInvoAccID
        End Get
        Set(ByVal Value As Integer)
            lInvoAccID = Value
        End Set
    End Property

    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' An equal value leaves the status unchanged, while a real change marks a Saved object
            ' Modify. InvoiceID below works the same way.
            If lAccountID <> Value Then
                lAccountID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A missing or negative key falls back to InvoAccID. If that is still -1, it returns False
    ''' without clearing anything.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bolReturn As Boolean

        If lKey < 0 Then
            lKey = lInvoAccID
        End If

        If lKey < 0 Then
            Return False
        End If

        bolReturn = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lInvoAccID = lKey
                bolReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Saved status lets later setter calls switch the object to Modify.
        lObjStatus = SysObjStatusConstants.Status_Saved
        Return bolReturn

' Any failure resets every field to -1 and the status to New, so no half-loaded data remains.
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lInvoAccID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' The object already holds this saved row, so it only switches to New and drops the old
        ' ID; SaveToDB sets the inserted one.
        If lKey = lInvoAccID And lObjStatus = SysObjStatusConstants.Status_Saved Then
            lInvoAccID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        End If

        ' The load path clears the fields itself on failure. On success the ID is dropped so that
        ' SaveToDB inserts a copy.
        If LoadFromDB(lKey) = False Then
            Return False
        Else
            lInvoAccID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        End If
    End Function

    ''' <summary>
    ''' New inserts, Modify updates by InvoAccID, Saved returns True without a query, and any other
    ''' status fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bolReturn As Boolean

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Status_New
                    strSQL = GetInsertSQL()

                    ' Values of 0 or below count as a failed insert, but they still overwrite
                    ' lInvoAccID.
                    lInvoAccID = G_objService.DB_GetInsertID(strSQL, False)

                    If lInvoAccID > 0 Then
                        lObjStatus = SysObjStatusConstants.Status_Saved
                        bolReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.Status_Modify
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.Status_Saved
                        bolReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.Status_Saved
                    bolReturn = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bolReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key defaults to the current ID. After a successful delete the object is cleared whatever
    ''' key was passed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bolReturn As Boolean

        If lKey < 0 Then
            lKey = lInvoAccID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bolReturn = False

        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete SvcInvoAcc Where InvoAccID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.Status_New
                bolReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bolReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Resets the object to New with all IDs at -1.
        ClearData(False)
        Return bolReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the fields directly, bypassing the setters, so the status is not changed here. lKey is
    ''' only read.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsData As Recordset
        Dim bolReturn As Boolean
        Dim strSQL As String

        strSQL = "Select * From SvcInvoAcc Where InvoAccID = " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsData.EOF = True Then
            bolReturn = False
            rsData.Close()
            Return bolReturn
        Else
            bolReturn = True
        End If

        ' Both columns pass through SB_MyVal and are converted implicitly to Integer.
        lAccountID = G_objService.SB_MyVal(rsData.Fields("AccountID").Value)
        lInvoiceID = G_objService.SB_MyVal(rsData.Fields("InvoiceID").Value)

        rsData.Close()
        Return bolReturn

' The recordset is closed only if it exists and is still open at the point of the error.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then
            rsData.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes both data columns and targets the row whose key is the current InvoAccID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcInvoAcc Set "

        strSQL = strSQL & "AccountID=" & lAccountID & ","
        strSQL = strSQL & "InvoiceID=" & lInvoiceID & ""

        strSQL = strSQL & " Where InvoAccID=" & lInvoAccID

        Return strSQL
    End Function

    ''' <summary>
    ''' InvoAccID is left out, and its value comes back from DB_GetInsertID in SaveToDB. The values
    ''' follow the column order InvoiceID then AccountID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcInvoAcc ("

        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "AccountID"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & lAccountID & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Every ID returns to -1 and the status to New, so the next save inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.Status_New

        lInvoAccID = -1
        lAccountID = -1
        lInvoiceID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Saved changes, to Modify, so a New object keeps taking the insert path.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_New
                'Do nothing
            Case SysObjStatusConstants.Status_Modify
                'Do nothing
            Case SysObjStatusConstants.Status_Saved
                lObjStatus = SysObjStatusConstants.Status_Modify
            Case SysObjStatusConstants.Status_Remove
                'Do nothing
        End Select
    End Sub

End Class
