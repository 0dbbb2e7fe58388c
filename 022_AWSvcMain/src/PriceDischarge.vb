' Maps one PriceDischarge row onto an object whose status flag decides what SaveToDB sends: an
' insert for New, an update for Modified, and nothing for Valid. Loading goes through LoadFromDB
' and LoadDataFromDB, setters mark a Valid object Modified through ChangeObjStatus, and SaveToDB
' and Delete write back through the service stored by SetService. After an insert,
' MakingTsFeeGroupCode builds a fee group number from the new ID and writes it to the row, and
' Delete uses that number to remove matching TsInputFee rows. CopyConFromPriceMain needs a loaded
' or saved record; it reads the container types of a PriceCon price and hands each one to a
' PriceDisCon linked to this record.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class PriceDischarge
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB branches on this flag. New inserts, Modified updates, Valid writes nothing, and any
    ''' other value such as Empty or Locked is refused.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Known failures assign a message and each handler appends ErrorToString. Success does not
    ''' clear it, so old text may remain.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 after ClearData. LoadFromDB, CopyFromDB and Delete fall back to this field and treat a
    ''' negative value as no key.
    ''' </summary>
    Private lPriDischargeID As Integer
    Private strDisPortNo As String
    Private strDestPortNo As String
    ''' <summary>
    ''' Filled by MakingTsFeeGroupCode once the row exists. Delete removes TsInputFee rows whose
    ''' FeeGroupNo matches it, and only when it is not empty.
    ''' </summary>
    Private strDestFeeGrpNo As String
    Private strDestAgentNo As String
    Private strDestDaysNote As String
    Private strDestPortNote As String

    Private Sub Class_Initialize_Renamed()
        Call SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Keeps the previous service when the new one reports no connection, and returns False.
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
            ' Skips ChangeObjStatus, which lets a caller force New so that SaveToDB inserts, or
            ' force any other state.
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
    ''' This setter does not mark the object Modified, so changing the ID of a Valid record leaves
    ''' SaveToDB with nothing to write.
    ''' </summary>
    Public Property PriDischargeID() As Integer
        Get
            PriDischargeID = lPriDischargeID
        End Get
        Set(ByVal Value As Integer)
            lPriDischargeID = Value
        End Set
    End Property


    Public Property DisPortNo() As String
        Get
            DisPortNo = strDisPortNo
        End Get
        Set(ByVal Value As String)
            ' Equal values exit early, so a loaded record stays Valid when a field is set to the
            ' value it already holds. Every string setter below does the same.
            If strDisPortNo = Value Then Exit Property
            strDisPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DestPortNo() As String
        Get
            DestPortNo = strDestPortNo
        End Get
        Set(ByVal Value As String)
            If strDestPortNo = Value Then Exit Property
            strDestPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DestFeeGrpNo() As String
        Get
            DestFeeGrpNo = strDestFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strDestFeeGrpNo = Value Then Exit Property
            strDestFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DestAgentNo() As String
        Get
            DestAgentNo = strDestAgentNo
        End Get
        Set(ByVal Value As String)
            If strDestAgentNo = Value Then Exit Property
            strDestAgentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DestDaysNote() As String
        Get
            DestDaysNote = strDestDaysNote
        End Get
        Set(ByVal Value As String)
            If strDestDaysNote = Value Then Exit Property
            strDestDaysNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DestPortNote() As String
        Get
            DestPortNote = strDestPortNote
        End Get
        Set(ByVal Value As String)
            If strDestPortNote = Value Then Exit Property
            strDestPortNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' With no argument the current ID is used. A negative result returns the default False
        ' with no message.
        If lKey < 0 Then lKey = lPriDischargeID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' On success, the key and then the status are set here, because LoadDataFromDB sets
            ' neither.
            If LoadDataFromDB(lKey) = True Then
                lPriDischargeID = lKey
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

' Every failure path clears the object to Empty with ID -1, so nothing stale survives a failed
' load.
ErrorHandler:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Makes the record an unsaved copy by setting the ID to -1 and the status to New, while the
    ''' field values remain. A key equal to the already loaded Valid ID skips the database read.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPriDischargeID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lPriDischargeID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid Then
            lPriDischargeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) = True Then
            lPriDischargeID = -1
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
            ' A freshly cleared record is Empty and ChangeObjStatus keeps it Empty, so it reaches
            ' Case Else unless ObjStatus is first set to New.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL
                    ' The insert leaves the ID column out, so the new key comes from
                    ' DB_GetInsertID, and 0 or less is taken as failure.
                    lPriDischargeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriDischargeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusValid
                        SaveToDB = True
                        '进行后续保存
                        MakingTsFeeGroupCode()
                        ' A failed group-number update shows up only as status Modified. Jumping
                        ' to the handler turns the already set True into False, even though the
                        ' row was inserted and lPriDischargeID holds its ID.
                        If lObjStatus <> SysConst.SysObjStatusConstants.SysObjStatusValid Then
                            strErrorMsg = "更新数据错误!"
                            GoTo ErrorHandler
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusModified
                    strSQL = GetUpdateSQL
                    ' The update is keyed on lPriDischargeID as it stands, and the status returns
                    ' to Valid only when the execute reports success.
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

        If lKey < 0 Then lKey = lPriDischargeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' The load refreshes strDestFeeGrpNo from the database before the delete is built, and
            ' it overwrites any unsaved edits. A failed load has already cleared the object.
            If LoadFromDB(lKey) = True Then
                ' The row delete and, when there is a group number, the fee delete are sent
                ' together as one batch.
                strSQL = "Delete PriceDischarge Where PriDischargeID= " & lKey & vbCrLf
                If strDestFeeGrpNo <> "" Then strSQL = strSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "'"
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

        ' After a successful delete, ClearData leaves ID -1 and status Empty for the caller.
        Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Rejects a negative price ID and an Empty record, so the record must be loaded or saved first
    ''' to have an ID to link to. No On Error is set here, so database errors raise to the caller.
    ''' </summary>
    Public Function CopyConFromPriceMain(ByVal lPriceID As Integer) As Boolean
        Dim objCon As PriceDisCon = New PriceDisCon
        Dim rsTmp As ADODB.Recordset
        Dim i As Integer
        Dim strContainerTypeNo As String

        strContainerTypeNo = ""
        If lPriceID < 0 Then
            strErrorMsg = "lPriceID号码不对"
            CopyConFromPriceMain = False
            Exit Function
        ElseIf lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty Then
            strErrorMsg = "当前状态不对,必须先装载!"
            CopyConFromPriceMain = False
            Exit Function
        Else
            objCon.SetService(G_objService)
            ' Every ContainerTypeNo of the price is joined with a trailing comma. For example,
            ' rows A and B build "A,B,", and the Left call below trims that to "A,B".
            rsTmp = G_objService.DB_ExecSelectSQL("Select * from PriceCon Where PriceID=" & lPriceID, False)
            Do While rsTmp.EOF = False
                strContainerTypeNo = strContainerTypeNo & G_objService.SB_MyTrim(rsTmp.Fields("ContainerTypeNo").Value) & ","
                rsTmp.MoveNext()
            Loop
            rsTmp.Close()

            ' If the price has no PriceCon rows, no PriceDisCon is touched and the result is still
            ' True.
            If strContainerTypeNo <> "" Then
                strContainerTypeNo = Left(strContainerTypeNo, Len(strContainerTypeNo) - 1)
                ' Loops i from 1 to the count from SB_SeperateGetCount and takes item i with
                ' SB_SeperateGetItem, so items are numbered from 1.
                For i = 1 To G_objService.SB_SeperateGetCount(strContainerTypeNo, ",")
                    ' The same PriceDisCon object is reused, so ClearData resets its fields and
                    ' status before each item.
                    objCon.ClearData()
                    objCon.DisConTypeNo = G_objService.SB_SeperateGetItem(strContainerTypeNo, i, ",")

                    objCon.PriDischargeID = lPriDischargeID
                    ' The loop stops at the first False, and items handled in earlier passes are
                    ' not undone.
                    If Not objCon.SaveToDB() Then
                        strErrorMsg = "新增数据错误!"
                        CopyConFromPriceMain = False
                        Exit Function
                    End If
                Next
            End If
            CopyConFromPriceMain = True
        End If
    End Function

    ''' <summary>
    ''' Fills the six data fields from the first row of the key. Setting the ID and status is left
    ''' to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From PriceDischarge Where PriDischargeID = " & lKey

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row returns False, and LoadFromDB then clears the object.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        strDisPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DisPortNo").Value)
        strDestPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DestPortNo").Value)
        strDestFeeGrpNo = G_objService.SB_MyTrim(rsTmp.Fields("DestFeeGrpNo").Value)
        strDestAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("DestAgentNo").Value)
        strDestDaysNote = G_objService.SB_MyTrim(rsTmp.Fields("DestDaysNote").Value)
        strDestPortNote = G_objService.SB_MyTrim(rsTmp.Fields("DestPortNote").Value)
        rsTmp.Close()

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Each string is quoted after SB_FormatSQLString. For ID 8, the statement ends
        ' "DestPortNote='…' Where PriDischargeID=8".
        strSQL = "Update PriceDischarge Set "
        strSQL = strSQL & "DisPortNo='" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strSQL = strSQL & "DestPortNo='" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "DestFeeGrpNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "',"
        strSQL = strSQL & "DestAgentNo='" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strSQL = strSQL & "DestDaysNote='" & G_objService.SB_FormatSQLString(strDestDaysNote) & "',"
        strSQL = strSQL & "DestPortNote='" & G_objService.SB_FormatSQLString(strDestPortNote) & "'"
        strSQL = strSQL & " Where PriDischargeID=" & lPriDischargeID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must match in order. The ID is omitted because
        ' SaveToDB reads it back from DB_GetInsertID.
        strSQL = "Insert Into PriceDischarge ("
        strSQL = strSQL & "DisPortNo,"
        strSQL = strSQL & "DestPortNo,"
        strSQL = strSQL & "DestFeeGrpNo,"
        strSQL = strSQL & "DestAgentNo,"
        strSQL = strSQL & "DestDaysNote,"
        strSQL = strSQL & "DestPortNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestDaysNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets the ID to -1, sets all six strings to "" and sets status Empty. The negative-key checks
    ''' elsewhere rely on this -1.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty

        lPriDischargeID = -1
        strDisPortNo = ""
        strDestPortNo = ""
        strDestFeeGrpNo = ""
        strDestAgentNo = ""
        strDestDaysNote = ""
        strDestPortNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Valid moves to Modified. New matches no case and stays New, while Empty, Modified and
    ''' Locked are kept.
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

    Private Sub MakingTsFeeGroupCode()
        ' The number depends on the new ID, so this runs only after an insert. If the update fails,
        ' the record is left Modified so a later save writes it.
        strDestFeeGrpNo = GetFeeGroupNo(2, lPriDischargeID)
        ' Only DestFeeGrpNo is written, keyed on the new ID, so the other columns keep the values
        ' just inserted.
        If Not G_objService.DB_ExecUpdateSQL("Update PriceDischarge Set DestFeeGrpNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "' Where PriDischargeID = " & lPriDischargeID, False) Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModified
        End If
    End Sub

End Class
