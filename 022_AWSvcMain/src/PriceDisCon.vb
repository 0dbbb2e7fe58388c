' Maps one PriceDisCon row onto an object whose status flag decides what SaveToDB sends: an insert
' for New, an update for Modified, and nothing for Valid. LoadFromDB and CopyFromDB fill the
' fields through LoadDataFromDB. The property setters move a Valid object to Modified through
' ChangeObjStatus. SaveToDB and Delete write back through the service stored by SetService. After
' a successful insert, MakingTsFeeGroupCode tries to save a TsInputFee entry through AfterInsert
' and stores its ID and a group number on the new row, and Delete later uses that number to remove
' the fee entries along with the row.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class PriceDisCon
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modified updates and Valid writes nothing. Empty, Locked or
    ''' any other value is refused with an error message.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Known failures assign a message and each handler appends ErrorToString. A successful call
    ''' does not clear it, so it can still hold text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. ClearData sets it to -1 for none, and LoadFromDB, CopyFromDB and Delete
    ''' treat any negative key as missing.
    ''' </summary>
    Private lPriDisConID As Integer
    Private lPriDischargeID As Integer
    ''' <summary>
    ''' InputFeeID of the TsInputFee entry saved by AfterInsert, or -1 until one is saved or loaded.
    ''' </summary>
    Private lDisFrtFeeID As Integer
    Private strDisConTypeNo As String
    ''' <summary>
    ''' Group number written by MakingTsFeeGroupCode after an insert. Delete removes the TsInputFee
    ''' rows that carry it, and skips that step when it is empty.
    ''' </summary>
    Private strDisConFeeGrpNo As String
    Private strPriDisConNote As String

    Private Sub Class_Initialize_Renamed()
        Call SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Stores the service only when its connection is open. On False the object keeps its previous
    ''' service, which every database method here goes through.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly and skips ChangeObjStatus, so setting New on a filled object is a
            ' way to make SaveToDB insert it as a new row.
            If lObjStatus = Value Then Exit Property

            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status alone. Changing the ID of a Valid
    ''' object therefore makes SaveToDB write nothing, while a Modified object is updated under the
    ''' new ID.
    ''' </summary>
    Public Property PriDisConID() As Integer
        Get
            PriDisConID = lPriDisConID
        End Get
        Set(ByVal Value As Integer)
            lPriDisConID = Value
        End Set
    End Property

    Public Property PriDischargeID() As Integer
        Get
            PriDischargeID = lPriDischargeID
        End Get
        Set(ByVal Value As Integer)
            ' Equal values exit early, so setting a field to the value it already holds does not
            ' mark a loaded object Modified. The other setters follow the same pattern.
            If lPriDischargeID = Value Then Exit Property
            lPriDischargeID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DisFrtFeeID() As Integer
        Get
            DisFrtFeeID = lDisFrtFeeID
        End Get
        Set(ByVal Value As Integer)
            If lDisFrtFeeID = Value Then Exit Property
            lDisFrtFeeID = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property DisConTypeNo() As String
        Get
            DisConTypeNo = strDisConTypeNo
        End Get
        Set(ByVal Value As String)
            If strDisConTypeNo = Value Then Exit Property
            strDisConTypeNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DisConFeeGrpNo() As String
        Get
            DisConFeeGrpNo = strDisConFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strDisConFeeGrpNo = Value Then Exit Property
            strDisConFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PriDisConNote() As String
        Get
            PriDisConNote = strPriDisConNote
        End Get
        Set(ByVal Value As String)
            If strPriDisConNote = Value Then Exit Property
            strPriDisConNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' With no argument the current ID is used. If that is still -1, the function returns its
        ' default False without setting a message.
        If lKey < 0 Then lKey = lPriDisConID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB fills the data fields but not the ID or status, so both are set here
            ' only after it succeeds.
            If LoadDataFromDB(lKey) = True Then
                lPriDisConID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid
        Exit Function

' Any failure, including a missing row, runs ClearData and leaves status Empty, so a failed load
' discards what the object held before.
ErrorHandler:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a record into an unsaved copy: the fields stay, the ID becomes -1 and the status
    ''' becomes New, so the next SaveToDB inserts a new row. After LoadFromDB(12), calling
    ''' CopyFromDB() matches the loaded Valid row and skips the read.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPriDisConID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lPriDisConID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid Then
            lPriDisConID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) = True Then
            lPriDisConID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler

        Dim strSQL As String

        'Before Insert
        If G_objService.DB_IsConnect = True Then
            ' Empty and Locked fall to Case Else. Because ChangeObjStatus leaves Empty as it is, a
            ' record filled after ClearData needs ObjStatus set to New before it can be saved.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL
                    ' The insert has no ID column, so the key comes back from DB_GetInsertID. A
                    ' value of 0 or less counts as failure and stays in lPriDisConID.
                    lPriDisConID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriDisConID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid
                        SaveToDB = True
                        ' This step runs only on the insert path because the group number is built
                        ' from the new ID. SaveToDB is already True at this point.
                        MakingTsFeeGroupCode()
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusModified
                    ' Updates the row named by lPriDisConID, so that field must still hold the
                    ' loaded key.
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusValid
                    '不做改变
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String

        If lKey < 0 Then lKey = lPriDisConID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' Loading first reads the fee group number from the database and replaces the object's
            ' current fields. If the row is missing, LoadFromDB has already cleared them.
            If LoadFromDB(lKey) = True Then
                ' Both deletes are joined by vbCrLf into one batch, so the row and its fee entries
                ' go out in a single DB_ExecUpdateSQL call.
                strSQL = "Delete PriceDisCon Where PriDisConID= " & lKey & vbCrLf
                If strDisConFeeGrpNo <> "" Then strSQL = strSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "'" & vbCrLf
            Else
                Delete = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' A successful delete ends here, so the caller sees ID -1 and status Empty.
        Call ClearData()
        Exit Function

' On a failed execute, the fields loaded above are kept.
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills only the five data fields from the first matching row. The caller sets the ID and
    ''' status, and the ByRef key is only read.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From PriceDisCon Where PriDisConID = " & lKey

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' A missing row returns False without adding a message of its own.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lPriDischargeID = G_objService.SB_MyVal(rsTmp.Fields("PriDischargeID").Value)
        lDisFrtFeeID = G_objService.SB_MyVal(rsTmp.Fields("DisFrtFeeID").Value)
        strDisConTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("DisConTypeNo").Value)
        strDisConFeeGrpNo = G_objService.SB_MyTrim(rsTmp.Fields("DisConFeeGrpNo").Value)
        strPriDisConNote = G_objService.SB_MyTrim(rsTmp.Fields("PriDisConNote").Value)
        rsTmp.Close()

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset if the error came after it was opened.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Numbers go in unquoted and strings go in quoted after SB_FormatSQLString. For example,
        ' discharge 5, fee 7 and ID 12 give "Update PriceDisCon Set
        ' PriDischargeID=5,DisFrtFeeID=7,DisConTypeNo='…',… Where PriDisConID=12".
        strSQL = "Update PriceDisCon Set "
        strSQL = strSQL & "PriDischargeID=" & lPriDischargeID & ","
        strSQL = strSQL & "DisFrtFeeID=" & lDisFrtFeeID & ","
        strSQL = strSQL & "DisConTypeNo='" & G_objService.SB_FormatSQLString(strDisConTypeNo) & "',"
        strSQL = strSQL & "DisConFeeGrpNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "',"
        strSQL = strSQL & "PriDisConNote='" & G_objService.SB_FormatSQLString(strPriDisConNote) & "'"
        strSQL = strSQL & " Where PriDisConID=" & lPriDisConID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order. PriDisConID is left out
        ' because SaveToDB gets it from DB_GetInsertID. A cleared record would insert -1 for both
        ' IDs.
        strSQL = "Insert Into PriceDisCon ("
        strSQL = strSQL & "PriDischargeID,"
        strSQL = strSQL & "DisFrtFeeID,"
        strSQL = strSQL & "DisConTypeNo,"
        strSQL = strSQL & "DisConFeeGrpNo,"
        strSQL = strSQL & "PriDisConNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriDischargeID & ","
        strSQL = strSQL & lDisFrtFeeID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisConTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriDisConNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets both foreign IDs and the key to -1, sets the strings to "" and sets the status to
    ''' Empty. The negative-key checks elsewhere look for this -1.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty

        lPriDisConID = -1
        lPriDischargeID = -1
        lDisFrtFeeID = -1
        strDisConTypeNo = ""
        strDisConFeeGrpNo = ""
        strPriDisConNote = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Valid moves to Modified. Empty, Modified and Locked stay as they are, and New matches
    ''' no case and stays New, so editing a new record still leads to an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusEmpty
                Exit Sub
            Case SysConst.SysObjStatusConstants.SysObjStatusModified
                Exit Sub
            Case SysConst.SysObjStatusConstants.SysObjStatusValid
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModified
                Exit Sub
            Case SysConst.SysObjStatusConstants.SysObjStatusLocked
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Saves a TsInputFee with fixed type values and a fee type from DB_GetSystemValue(6005).
    ''' lDisFrtFeeID takes its InputFeeID only when that save succeeds; otherwise the field keeps
    ''' its previous value.
    ''' </summary>
    Private Sub AfterInsert()
        Dim theTsInFee As TsInputFee = New TsInputFee

        theTsInFee.SetService(G_objService)
        theTsInFee.CurrencyType = 1
        theTsInFee.CreditDebitType = 0
        theTsInFee.AccountType = 2
        theTsInFee.FeeObjectType = 2
        theTsInFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        If theTsInFee.SaveToDB Then
            lDisFrtFeeID = theTsInFee.InputFeeID
        End If
    End Sub

    Private Sub MakingTsFeeGroupCode()
        'after Insert 
        Dim strSQL As String
        ' Compared with the field after AfterInsert to tell whether a new fee entry was saved.
        Dim lPrevFeeID As Integer = lDisFrtFeeID
        AfterInsert()

        ' Uses the new row ID, so it must run after the insert. The fields change in memory
        ' without ChangeObjStatus, so the status stays Valid.
        strDisConFeeGrpNo = GetFeeGroupNo(3, lPriDisConID)
        strSQL = "Update PriceDisCon Set DisFrtFeeID=" & lDisFrtFeeID & ",DisConFeeGrpNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "' Where PriDisConID = " & lPriDisConID & vbCrLf
        ' Tags the new fee entry with this row's group number so Delete can find it again. When a
        ' new entry was saved, both updates go in one batch, and its result is not checked.
        If lDisFrtFeeID <> lPrevFeeID Then strSQL = strSQL & "Update TsInputFee Set FeeGroupNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "' Where InputFeeID=" & lDisFrtFeeID
        G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub
End Class
