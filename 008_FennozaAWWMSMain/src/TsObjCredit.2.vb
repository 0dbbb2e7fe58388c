' Keeps one TsObjCredit row as an object: it loads the row by ID, tracks whether the in-memory
' copy is new, unchanged or edited, and writes it back with an INSERT or UPDATE built as SQL text.
' Setters that change a value pass through ChangeObjStatus, which moves a loaded object from
' StatusSelect to StatusModify, and SaveToDB picks its statement from that status. All database
' work goes through G_objService, so SetService must be given a connected service before
' LoadFromDB, SaveToDB, Delete or the confirm calls. MakeConfirm and MakeConfirmCancel load a
' separate instance of the row to check its stored flag and then run a direct UPDATE, and Delete
' refuses rows whose stored ConfirmFlag is above zero.
Imports CalvoBex
Public Class TsObjCredit
    Inherits SysBaseCargo

#Region " Member Variables "
    ''' <summary>
    ''' StatusNew after construction, ClearData, CopyFromDB or Delete, StatusSelect after a
    ''' successful load or save, and StatusModify once a setter changes a field of a StatusSelect
    ''' object.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Most failure paths append to this text with +=, and no method resets it at the start of a
    ''' call, so it can still hold messages from earlier failures.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means no stored row. LoadFromDB, CopyFromDB and Delete use this value when called without
    ''' a key, and SaveToDB replaces it with the ID returned by the insert.
    ''' </summary>
    Private lTsObjCreditID As Integer
    Private strCustomerNo As String
    Private cCreditAmount As Decimal
    Private lCreditCurrType As Integer
    Private lCreditPayMode As Integer
    Private strNote As String
    ''' <summary>
    ''' ClearData sets all three dates to 1900-01-01, and that value is written out as-is by the SQL
    ''' builders.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String

    ''' <summary>
    ''' MakeConfirm sets 1 and MakeConfirmCancel sets 0. Delete blocks any stored value above zero,
    ''' but MakeConfirmCancel accepts only exactly 1.
    ''' </summary>
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String
#End Region

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is replaced only when it reports a live connection. On False the previous
    ''' G_objService stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning here skips ChangeObjStatus, so a caller can force any status, for example
            ' StatusModify to make SaveToDB run an update.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, changing the ID leaves the status alone. GetUpdateSQL uses this ID
    ''' in its WHERE clause, so a new value redirects the next update to that row.
    ''' </summary>
    Public Property TsObjCreditID() As Integer
        Get
            Return lTsObjCreditID
        End Get
        Set(ByVal Value As Integer)
            lTsObjCreditID = Value
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            ' The field is written and the status changed only when the value differs, so
            ' assigning the same value keeps a loaded object in StatusSelect and SaveToDB then
            ' writes nothing.
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditAmount() As Decimal
        Get
            Return cCreditAmount
        End Get
        Set(ByVal Value As Decimal)
            If cCreditAmount <> Value Then
                cCreditAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditCurrType() As Integer
        Get
            Return lCreditCurrType
        End Get
        Set(ByVal Value As Integer)
            If lCreditCurrType <> Value Then
                lCreditCurrType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            ' This does not mark the record modified. MakeConfirm and
            ' MakeConfirmCancel are the calls that change the stored flag.
            lConfirmFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is held in the Integer field lCreditPayMode and goes into the SQL as a number.
    ''' </summary>
    Public Property CreditPayMode() As String
        Get
            Return (lCreditPayMode)
        End Get
        Set(ByVal Value As String)
            If lCreditPayMode <> Value Then
                lCreditPayMode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key, the current ID is used. If that is also negative, the call returns False
    ''' without touching the data or the message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bIsLoadOK As Boolean
        If lKey < 0 Then lKey = lTsObjCreditID
        If lKey < 0 Then Return False

        bIsLoadOK = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both on a missing row and on a read error. Either way
            ' the error path clears the object, so a failed reload leaves a blank StatusNew
            ' object, not the old values.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            Else
                lTsObjCreditID = lKey
                bIsLoadOK = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set only on success, marking the object as matching the stored row.
        lObjStatus = SysConst.SysObjStatusConstants.StatusSelect
        Return bIsLoadOK

' Reached by GoTo as well as by runtime errors. It appends the text of the current error, if any,
' after the message set before the jump.
L1:
        Call ClearData(False)
        strErrorMsg += ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Either way the object ends up StatusNew with ID -1, and the next SaveToDB inserts a new
    ''' row. For example, with row 42 loaded and unchanged, CopyFromDB(42) flips the status and
    ''' sets the ID to -1 without a read. CopyFromDB(57) loads row 57 and then sets the ID to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTsObjCreditID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTsObjCreditID And lObjStatus = SysConst.SysObjStatusConstants.StatusSelect Then
            lTsObjCreditID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            lTsObjCreditID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The status decides the action: StatusNew inserts, StatusModify updates, StatusSelect returns
    ''' True without any SQL, and any other status fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.StatusNew
                    strSQL = Me.GetInsertSQL
                    ' An ID above zero counts as success. Otherwise the field keeps the returned
                    ' value, the status stays StatusNew and a retry inserts again.
                    lTsObjCreditID = G_objService.DB_GetInsertID(strSQL, False)

                    If lTsObjCreditID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.StatusSelect
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysConst.SysObjStatusConstants.StatusModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.StatusSelect
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case SysConst.SysObjStatusConstants.StatusSelect
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

' Every branch above returns, so this is reached only by GoTo or a runtime error.
L2:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key may name any row, not just the one this object holds. A separate instance reads the
    ''' stored confirmation flag and customer number, so unsaved edits here do not affect the check.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bIsDeleteOK As Boolean
        Dim strSQL As String
        Dim oCredit As New TsObjCredit

        If lKey < 0 Then
            lKey = lTsObjCreditID
        End If

        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bIsDeleteOK = False

        If G_objService.DB_IsConnect Then
            oCredit.SetService(G_objService)
            ' If the row cannot be loaded, the delete is still attempted and the customer number
            ' passed on is the cleared empty value.
            If oCredit.LoadFromDB(lKey) Then
                If oCredit.ConfirmFlag > 0 Then
                    strErrorMsg = "此数据已审核，不可删除!"
                    Return False
                End If
            End If
            strSQL = "Delete From TsObjCredit Where TsObjCreditID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.StatusNew
                bIsDeleteOK = True
                ' SubCheckTotalCredit gets the customer of the deleted row as read before the
                ' delete.
                Call SubCheckTotalCredit(oCredit.CustomerNo)
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bIsDeleteOK = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ClearData runs on this object even when lKey named another row, so a successful delete
        ' always leaves it blank with ID -1.
        Call ClearData(False)
        Return bIsDeleteOK
L1:
        strErrorMsg += ErrorToString()

        Return False
    End Function

    ''' <summary>
    ''' Reads only the first row for the key and fills every field, including ID and confirmation
    ''' data. A missing row returns False with no message added.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRst As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From TsObjCredit Where TsObjCreditID = " & lKey

        objRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRst.EOF Then
            objRst.Close()
            Return False
        End If

        With objRst
            ' Each column is converted through the service helpers, so the column names must match
            ' the TsObjCredit table exactly.
            lTsObjCreditID = G_objService.SB_MyVal(.Fields("TsObjCreditID").Value)
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            cCreditAmount = G_objService.SB_MyVal(.Fields("CreditAmount").Value)
            lConfirmFlag = G_objService.SB_MyVal(.Fields("ConfirmFlag").Value)
            lCreditCurrType = G_objService.SB_MyVal(.Fields("CreditCurrType").Value)
            lCreditPayMode = G_objService.SB_MyVal(.Fields("CreditPayMode").Value)
            strNote = G_objService.SB_MyTrim(.Fields("Note").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            dtConfirmDate = G_objService.DB_MyDate(.Fields("ConfirmDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(.Fields("LatestPersonNo").Value)
            strConfirmPersonNo = G_objService.SB_MyTrim(.Fields("ConfirmPersonNo").Value)
        End With
        objRst.Close()
        Return True
L0:
        strErrorMsg += ErrorToString()
        ' The recordset may never have been assigned or may already be closed when the error is
        ' raised, so it is closed only if it is still open.
        If Not objRst Is Nothing AndAlso objRst.State = ADODB.ObjectStateEnum.adStateOpen Then objRst.Close()

        Return False

    End Function

    ''' <summary>
    ''' Text fields go through SB_FormatSQLString and numbers are appended directly. LatestDate is
    ''' always written as Now, not from dtLatestDate, and the confirmation fields are written from
    ''' memory, so a save overwrites any confirmation made since this object was loaded.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TsObjCredit Set "
        strSQL += "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL += "CreditAmount=" & cCreditAmount & ","
        strSQL += "CreditCurrType=" & lCreditCurrType & ","
        strSQL += "ConfirmFlag=" & lConfirmFlag & ","
        strSQL += "CreditPayMode=" & lCreditPayMode & ","
        strSQL += "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        ' Dates use yyyy-MM-dd HH:mm:ss, so the default 1900-01-01 goes out as '1900-01-01
        ' 00:00:00'.
        strSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL += "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL += "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"

        strSQL += " Where TsObjCreditID=" & lTsObjCreditID
        Return strSQL
    End Function

    ''' <summary>
    ''' TsObjCreditID is left out of the column list and comes back through DB_GetInsertID. The
    ''' column order here must match the order of the values below.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into TsObjCredit ("
        strSQL += "CustomerNo,"
        strSQL += "CreditAmount,"
        strSQL += "CreditCurrType,"
        strSQL += "ConfirmFlag,"
        strSQL += "CreditPayMode,"
        strSQL += "Note,"
        strSQL += "MakingDate,"
        strSQL += "ConfirmDate,"
        strSQL += "MakingPersonNo,"
        strSQL += "LatestDate,"
        strSQL += "LatestPersonNo,"
        strSQL += "ConfirmPersonNo"
        strSQL += ") Values("
        strSQL += "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL += cCreditAmount & ","
        strSQL += lCreditCurrType & ","
        strSQL += lConfirmFlag & ","
        strSQL += lCreditPayMode & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As with the update, LatestDate is stamped with the current time rather than taken from
        ' the field.
        strSQL += "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
        strSQL += ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty default, marks the object StatusNew with ID -1, and is used
    ''' by the constructor, by failed loads and after Delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.StatusNew
        lTsObjCreditID = -1
        strCustomerNo = ""
        cCreditAmount = 0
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
    ''' Only StatusSelect changes: it becomes StatusModify. A StatusNew object stays new, so edits
    ''' before the first save still lead to an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.StatusNew
            Case SysConst.SysObjStatusConstants.StatusModify
            Case SysConst.SysObjStatusConstants.StatusSelect
                lObjStatus = SysConst.SysObjStatusConstants.StatusModify
            Case SysConst.SysObjStatusConstants.StatusDelete
        End Select
    End Sub

    ''' <summary>
    ''' The check uses the stored flag, not this object's field, and the new values are written
    ''' straight to the row. This object's fields are not updated, and a later SaveToDB from a stale
    ''' copy would write its own confirmation values back.
    ''' </summary>
    Public Function MakeConfirm(ByVal lMyTsObjCreditID As Integer) As Boolean
        Dim objTsMatPrice As New TsObjCredit
        Dim strSQL As String

        objTsMatPrice.SetService(G_objService)
        If objTsMatPrice.LoadFromDB(lMyTsObjCreditID) Then
            If objTsMatPrice.ConfirmFlag = 0 Then
                ' ConfirmDate comes from the database server's GetDate(), not the local clock used
                ' for LatestDate.
                strSQL = "Update TsObjCredit Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where TsObjCreditID=" & lMyTsObjCreditID
                Return G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                strErrorMsg = "此记录已审核，不可重复操作!"
                Return False
            End If
        Else
            ' A load failure passes on the loader's message, for example the no-connection text
            ' when the service is not connected.
            strErrorMsg = objTsMatPrice.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a stored flag of exactly 1 can be cancelled. The flag, date and person go back to the
    ''' same values ClearData uses for a new object.
    ''' </summary>
    Public Function MakeConfirmCancel(ByVal lMyTsObjCreditID As Integer) As Boolean
        Dim objTsMatPrice As New TsObjCredit
        Dim strSQL As String

        objTsMatPrice.SetService(G_objService)
        If objTsMatPrice.LoadFromDB(lMyTsObjCreditID) Then
            If objTsMatPrice.ConfirmFlag = 1 Then
                strSQL = "Update TsObjCredit Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where TsObjCreditID=" & lMyTsObjCreditID
                Return G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                strErrorMsg = "此记录未审核，不可取消!"
                Return False
            End If
        Else
            strErrorMsg = objTsMatPrice.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the same rule and message as the confirmation check inside Delete, but to a
    ''' TsMatPrice object.
    ''' </summary>
    Private Function SubCheckDelete(oMatPrice As TsMatPrice) As Boolean
        If oMatPrice.ConfirmFlag > 0 Then
            strErrorMsg = "此数据已审核，不可删除!"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Delete calls this with the customer number of the deleted row, which is empty when that row
    ''' could not be loaded first.
    ''' </summary>
    Private Sub SubCheckTotalCredit(ByVal strObjectNo As String)
    End Sub

End Class
