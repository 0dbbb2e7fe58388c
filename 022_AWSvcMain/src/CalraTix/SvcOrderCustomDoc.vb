' Keeps one row of the SvcOrderCustomDoc table in memory and moves it to and from the database
' through the shared G_objService connection. SetService must store a connected service before any
' database call, and every method below reads G_objService. LoadFromDB fills the private fields
' from a Select, SaveToDB turns them into an Insert or an Update depending on lObjStatus, and
' Delete reloads the row before removing it. Property setters change lObjStatus from 1 to 2 on a
' real change, so SaveToDB knows whether it has work to do. After an insert, update or delete,
' ExecProcedure is called for the owning OrderBillID.
Imports AWSvcMain
Namespace Global.CalraTix
Public Class SvcOrderCustomDoc
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: 0 means the row is not in the database and gets inserted, 1 means memory
    ''' matches the last load or save and nothing is written, 2 means an edited row that gets
    ''' updated; any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Each failure path appends to this text, and no method here resets it, so messages from
    ''' earlier failures stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. It is -1 while unsaved; SaveToDB fills it from the insert, and LoadFromDB,
    ''' CopyFromDB and Delete fall back to it when no key is passed.
    ''' </summary>
    Private lOrderCustomDocID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strCustomDocNo As String
    Private strCustomDocCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    Private strCommitPersonNo As String
    Private lReturnFlag As Integer
    Private dtReturnDate As Date
    Private strReturnPersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private strDocCompanyNo As String
    Private strCustomDocNote As String
    Private lGrantFlag As Integer
    Private dtGrantDate As Date
    Private strGrantPersonNo As String

    Private lDocStatus As Integer
    Private lExpressID As Integer '单证条码 (引用SvcOrderCustomDoc）
    Private strExpressCode As String '分单单证条码
    Private strExpressCorp As String '快递公司（引用BscExpress中的ExpressName）
    Private strDocCompanyName As String '收件单位或公司
    Private strDoc1Note As String '单证所含主单
    Private strDoc2Note As String '单证所含分单
    Private strExpressCorpNo As String '快递公司No
    Private dtExpressSendDate As Date     '发件日期
    Private strCusDocNumber As String     '报关单号


    ''' <summary>
    ''' Starts as an empty new object: ClearData gives status 0 and ID -1, so a first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only if it reports a live connection. Otherwise it returns False and
    ''' leaves the previous G_objService as it was.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller force the save mode, for example setting 2 to force an Update. The equality
    ''' check only skips an assignment that would change nothing.
    ''' </summary>
    Public Property [ObjStatus]() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property [ErrorMessage]() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data properties, this setter does not call ChangeObjStatus. Changing the key
    ''' alone does not mark the object dirty, but a later Update or Delete uses the new value.
    ''' </summary>
    Public Property [OrderCustomDocID]() As Integer
        Get
            OrderCustomDocID = lOrderCustomDocID
        End Get
        Set(ByVal value As Integer)
            lOrderCustomDocID = value
        End Set
    End Property

    ''' <summary>
    ''' Every data setter below follows this pattern: it writes the field and calls ChangeObjStatus
    ''' only when the value really differs, so assigning the same value to a loaded object keeps it
    ''' at status 1.
    ''' </summary>
    Public Property [OrderBillID]() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value below 1 counts as missing on insert: SaveToDB and CheckHBillID then look one up from
    ''' OrderBillID.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' VB string inequality treats Nothing and "" as equal, so setting Nothing over an empty string
    ''' does not mark the object dirty.
    ''' </summary>
    Public Property [CustomDocNo]() As String
        Get
            CustomDocNo = strCustomDocNo
        End Get
        Set(ByVal value As String)
            If strCustomDocNo <> value Then
                strCustomDocNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [CustomDocCode]() As String
        Get
            CustomDocCode = strCustomDocCode
        End Get
        Set(ByVal value As String)
            If strCustomDocCode <> value Then
                strCustomDocCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData defaults this to Today, with no time part, rather than to the 1900-01-01 value the
    ''' other dates get.
    ''' </summary>
    Public Property [MakingDate]() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [MakingPersonNo]() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This setter marks the object dirty, but GetInsertSQL and GetUpdateSQL never write this
    ''' field; they write the service's current time and parameter 101 instead. The in-memory value
    ''' stays as it was until the next LoadFromDB.
    ''' </summary>
    Public Property [LatestDate]() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like LatestDate, the value set here is not written to the database; the SQL takes
    ''' G_objService.LG_GetParaStr(101) instead.
    ''' </summary>
    Public Property [LatestPersonNo]() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Commit, Return, Over and Grant groups each have a flag, a date and a person number with
    ''' separate setters. Setting a flag does not fill its date or person, so callers set all three.
    ''' </summary>
    Public Property [CommitFlag]() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal value As Integer)
            If lCommitFlag <> value Then
                lCommitFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The 1900-01-01 default from ClearData is saved as '1900-01-01 00:00:00'.
    ''' </summary>
    Public Property [CommitDate]() As Date
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal value As Date)
            If dtCommitDate <> value Then
                dtCommitDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [CommitPersonNo]() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal value As String)
            If strCommitPersonNo <> value Then
                strCommitPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [ReturnFlag]() As Integer
        Get
            ReturnFlag = lReturnFlag
        End Get
        Set(ByVal value As Integer)
            If lReturnFlag <> value Then
                lReturnFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [ReturnDate]() As Date
        Get
            ReturnDate = dtReturnDate
        End Get
        Set(ByVal value As Date)
            If dtReturnDate <> value Then
                dtReturnDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [ReturnPersonNo]() As String
        Get
            ReturnPersonNo = strReturnPersonNo
        End Get
        Set(ByVal value As String)
            If strReturnPersonNo <> value Then
                strReturnPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [OverFlag]() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [OverDate]() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [OverPersonNo]() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [DocCompanyNo]() As String
        Get
            DocCompanyNo = strDocCompanyNo
        End Get
        Set(ByVal value As String)
            If strDocCompanyNo <> value Then
                strDocCompanyNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [CustomDocNote]() As String
        Get
            CustomDocNote = strCustomDocNote
        End Get
        Set(ByVal value As String)
            If strCustomDocNote <> value Then
                strCustomDocNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [GrantFlag]() As Integer
        Get
            GrantFlag = lGrantFlag
        End Get
        Set(ByVal value As Integer)
            If lGrantFlag <> value Then
                lGrantFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [GrantDate]() As Date
        Get
            GrantDate = dtGrantDate
        End Get
        Set(ByVal value As Date)
            If dtGrantDate <> value Then
                dtGrantDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [GrantPersonNo]() As String
        Get
            GrantPersonNo = strGrantPersonNo
        End Get
        Set(ByVal value As String)
            If strGrantPersonNo <> value Then
                strGrantPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved as an integer with no range check here; ClearData starts it at 0.
    ''' </summary>
    Public Property DocStatus() As Integer
        Get
            DocStatus = lDocStatus
        End Get
        Set(ByVal Value As Integer)
            If lDocStatus <> Value Then
                lDocStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to -1 in ClearData, and that value is written as it is on insert.
    ''' </summary>
    Public Property [ExpressID]() As Integer
        Get
            ExpressID = lExpressID
        End Get
        Set(ByVal value As Integer)
            If lExpressID <> value Then
                lExpressID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [ExpressCode]() As String
        Get
            ExpressCode = strExpressCode
        End Get
        Set(ByVal Value As String)
            If strExpressCode <> Value Then
                strExpressCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [ExpressCorp]() As String
        Get
            ExpressCorp = strExpressCorp
        End Get
        Set(ByVal Value As String)
            If strExpressCorp <> Value Then
                strExpressCorp = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [DocCompanyName]() As String
        Get
            DocCompanyName = strDocCompanyName
        End Get
        Set(ByVal Value As String)
            If strDocCompanyName <> Value Then
                strDocCompanyName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property [Doc1Note]() As String
        Get
            Doc1Note = strDoc1Note
        End Get
        Set(ByVal Value As String)
            If strDoc1Note <> Value Then
                strDoc1Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property [Doc2Note]() As String
        Get
            Doc2Note = strDoc2Note
        End Get
        Set(ByVal Value As String)
            If strDoc2Note <> Value Then
                strDoc2Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressCorpNo() As String
        Get
            ExpressCorpNo = strExpressCorpNo
        End Get
        Set(ByVal Value As String)
            If strExpressCorpNo <> Value Then
                strExpressCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved through the same "yyyy-MM-dd HH:mm:ss" format as the other dates, so its time part is
    ''' kept to the second.
    ''' </summary>
    Public Property ExpressSendDate() As Date
        Get
            ExpressSendDate = dtExpressSendDate
        End Get
        Set(ByVal Value As Date)
            If dtExpressSendDate <> Value Then
                dtExpressSendDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusDocNumber() As String
        Get
            CusDocNumber = strCusDocNumber
        End Get
        Set(ByVal Value As String)
            If strCusDocNumber <> Value Then
                strCusDocNumber = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the key is valid, the connection is live and the row exists. On
    ''' success the object holds that row with status 1. Any failure goes to ErrorHandle, which
    ''' clears every field back to a new object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        'Load the record from database with ID lKey
        If lKey < 0 Then lKey = lOrderCustomDocID
        ' With no key passed and an unsaved object, lKey stays -1. The function returns False here
        ' without setting an error message and without clearing data.
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the private fields directly and skips the setters, so loading
            ' does not trip ChangeObjStatus; status 1 is set once all fields are in.
            If LoadDataFromDB(lKey) Then
                lOrderCustomDocID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Reached only on success, so the loaded object is marked as matching the database.
        lObjStatus = 1
        Exit Function

ErrorHandle:
        ' A failed load leaves no half-filled record: status 0, ID -1 and all defaults.
        Me.ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the data stays, but the ID becomes -1 and the
    ''' status 0, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'To the same like LoadFrom all the same except:
        ' Set OrderCustomDocID to -1 so it can be saved as a new record.

        If lKey < 0 Then lKey = lOrderCustomDocID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderCustomDocID And lObjStatus = 1 Then
            lOrderCustomDocID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            ' If this load fails, LoadFromDB has already cleared the object.
            If LoadFromDB(lKey) Then
                lOrderCustomDocID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True for status 1 without touching the
    ''' database. On any failure the status is left unchanged, so a caller can correct the data and
    ''' call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    ' Two-step HBillID fill on insert. For example, with OrderBillID 42 and
                    ' HBillID -1, the service lookup runs first; if it returns 0, CheckHBillID
                    ' still sees a value below 1 and tries GetMBLToHBLID. An HBillID of 0 skips
                    ' this lookup but is still caught by CheckHBillID.
                    If lHBillID < 0 And lOrderBillID > 0 Then
                        lHBillID = G_objService.SV_GetSubOrderBillID(0, lOrderBillID, 2097152)
                    End If
                    Call CheckHBillID()
                    strSQL = GetInsertSQL()
                    ' OrderCustomDocID is not in the column list, so the database assigns it. A
                    ' result of 0 or less is taken as a failed insert, and that result is left in
                    ' lOrderCustomDocID.
                    lOrderCustomDocID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderCustomDocID > 0 Then
                        lObjStatus = 1
                        ' Runs only after the row is written. Update and Delete make the same
                        ' call, so any change to this table reaches the same follow-up for its
                        ' OrderBillID.
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case 2
                    ' The Update is keyed on lOrderCustomDocID, so an object whose status was
                    ' forced to 2 without a valid ID updates nothing useful.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' Status 1 means nothing changed since the last load or save, so no SQL is run and
                ' no procedure is called.
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes one row by key and returns True. The key falls back to the object's own ID, and -1
    ''' in both gives an error without touching the database.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lOrderCustomDocID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' Reloads the row first, so ExecProcedure and the log line use the stored OrderBillID
            ' and values, not unsaved edits. If the row is missing, LoadFromDB has already cleared
            ' the object.
            If LoadFromDB(lKey) Then
                strSQL = "Delete SvcOrderCustomDoc Where OrderCustomDocID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = 0
                    Delete = True
                    Call ExecProcedure(G_objService, 2, 0, lOrderBillID, -1, "", "")
                    ' GetLogString is built here, while the fields still hold the deleted row;
                    ' ClearData runs only after this.
                    G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandle
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' After a successful delete the object is reset to a new empty record and can be filled
        ' and inserted again.
        Me.ClearData()
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills every data field from the single row for lKey and returns False when no row matches.
    ''' It does not change lObjStatus or lOrderCustomDocID; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsT As ADODB.Recordset
        Dim strSQL As String

        On Error GoTo ErrorHandle

        ' The integer key is concatenated straight into the SQL text.
        strSQL = "Select * From SvcOrderCustomDoc Where OrderCustomDocID = " & lKey

        rsT = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No matching row: the recordset is closed here and the fields keep their earlier values.
        ' LoadFromDB then clears them through its error path.
        If rsT.EOF Then
            LoadDataFromDB = False
            rsT.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Numbers go through SB_MyVal and CInt, text through SB_MyTrim, and dates through
        ' DB_MyDate, the same service helpers for each column of that kind.
        lOrderBillID = CInt(G_objService.SB_MyVal(rsT.Fields("OrderBillID").Value))
        lHBillID = CInt(G_objService.SB_MyVal(rsT.Fields("HBillID").Value))
        strCustomDocNo = G_objService.SB_MyTrim(rsT.Fields("CustomDocNo").Value)
        strCustomDocCode = G_objService.SB_MyTrim(rsT.Fields("CustomDocCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsT.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsT.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsT.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsT.Fields("LatestPersonNo").Value)
        lCommitFlag = CInt(G_objService.SB_MyVal(rsT.Fields("CommitFlag").Value))
        dtCommitDate = G_objService.DB_MyDate(rsT.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(rsT.Fields("CommitPersonNo").Value)
        lReturnFlag = CInt(G_objService.SB_MyVal(rsT.Fields("ReturnFlag").Value))
        dtReturnDate = G_objService.DB_MyDate(rsT.Fields("ReturnDate").Value)
        strReturnPersonNo = G_objService.SB_MyTrim(rsT.Fields("ReturnPersonNo").Value)
        lOverFlag = CInt(G_objService.SB_MyVal(rsT.Fields("OverFlag").Value))
        dtOverDate = G_objService.DB_MyDate(rsT.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsT.Fields("OverPersonNo").Value)
        strDocCompanyNo = G_objService.SB_MyTrim(rsT.Fields("DocCompanyNo").Value)
        strCustomDocNote = G_objService.SB_MyTrim(rsT.Fields("CustomDocNote").Value)
        lGrantFlag = CInt(G_objService.SB_MyVal(rsT.Fields("GrantFlag").Value))
        dtGrantDate = G_objService.DB_MyDate(rsT.Fields("GrantDate").Value)
        strGrantPersonNo = G_objService.SB_MyTrim(rsT.Fields("GrantPersonNo").Value)

        lDocStatus = CInt(G_objService.SB_MyVal(rsT.Fields("DocStatus").Value))
        lExpressID = CInt(G_objService.SB_MyVal(rsT.Fields("ExpressID").Value))
        strExpressCode = G_objService.SB_MyTrim(rsT.Fields("ExpressCode").Value)
        strExpressCorp = G_objService.SB_MyTrim(rsT.Fields("ExpressCorp").Value)
        strDocCompanyName = G_objService.SB_MyTrim(rsT.Fields("DocCompanyName").Value)
        strDoc1Note = G_objService.SB_MyTrim(rsT.Fields("Doc1Note").Value)
        strDoc2Note = G_objService.SB_MyTrim(rsT.Fields("Doc2Note").Value)
        strExpressCorpNo = G_objService.SB_MyTrim(rsT.Fields("ExpressCorpNo").Value)
        dtExpressSendDate = G_objService.DB_MyDate(rsT.Fields("ExpressSendDate").Value)
        strCusDocNumber = G_objService.SB_MyTrim(rsT.Fields("CusDocNumber").Value)
        rsT.Close()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Closes the recordset only if it was created and is still open, since the error may come
        ' before the Select returns or after Close.
        If Not rsT Is Nothing AndAlso rsT.State <> ADODB.ObjectStateEnum.adStateClosed Then rsT.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update for every data column. Text goes through SB_FormatSQLString inside single
    ''' quotes, dates use the fixed format "yyyy-MM-dd HH:mm:ss", and integers are written bare.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strT As String

        strT = "Update SvcOrderCustomDoc Set "
        strT = strT & "OrderBillID=" & lOrderBillID & ","
        strT = strT & "HBillID=" & lHBillID & ","
        strT = strT & "CustomDocNo='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strT = strT & "CustomDocCode='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strT = strT & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo are stamped from the service on every update, whatever the
        ' fields hold.
        strT = strT & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strT = strT & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strT = strT & "CommitFlag=" & lCommitFlag & ","
        strT = strT & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strT = strT & "ReturnFlag=" & lReturnFlag & ","
        strT = strT & "ReturnDate='" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "ReturnPersonNo='" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strT = strT & "OverFlag=" & lOverFlag & ","
        strT = strT & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strT = strT & "DocCompanyNo='" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strT = strT & "CustomDocNote='" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strT = strT & "GrantFlag=" & lGrantFlag & ","
        strT = strT & "GrantDate='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "GrantPersonNo='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"

        strT = strT & "DocStatus=" & lDocStatus & ","
        strT = strT & "ExpressID=" & lExpressID & ","
        strT = strT & "ExpressCode='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strT = strT & "ExpressCorp='" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strT = strT & "DocCompanyName='" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strT = strT & "Doc1Note='" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strT = strT & "Doc2Note='" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strT = strT & "ExpressCorpNo='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strT = strT & "ExpressSendDate='" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last column has no trailing comma, so a column added after it needs a comma added
        ' here.
        strT = strT & "CusDocNumber='" & G_objService.SB_FormatSQLString(strCusDocNumber) & "'"

        ' Only the row whose key is held in memory is changed.
        strT = strT & " Where OrderCustomDocID=" & lOrderCustomDocID

        GetUpdateSQL = strT
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order and count, 32 columns each.
    ''' A new column needs an entry in both halves and also in GetUpdateSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strT As String
        strT = "Insert Into SvcOrderCustomDoc ("
        strT = strT & "OrderBillID,"
        strT = strT & "HBillID,"
        strT = strT & "CustomDocNo,"
        strT = strT & "CustomDocCode,"
        strT = strT & "MakingDate,"
        strT = strT & "MakingPersonNo,"
        strT = strT & "LatestDate,"
        strT = strT & "LatestPersonNo,"
        strT = strT & "CommitFlag,"
        strT = strT & "CommitDate,"
        strT = strT & "CommitPersonNo,"
        strT = strT & "ReturnFlag,"
        strT = strT & "ReturnDate,"
        strT = strT & "ReturnPersonNo,"
        strT = strT & "OverFlag,"
        strT = strT & "OverDate,"
        strT = strT & "OverPersonNo,"
        strT = strT & "DocCompanyNo,"
        strT = strT & "CustomDocNote,"
        strT = strT & "GrantFlag,"
        strT = strT & "GrantDate,"
        strT = strT & "GrantPersonNo,"

        strT = strT & "DocStatus,"
        strT = strT & "ExpressID,"
        strT = strT & "ExpressCode,"
        strT = strT & "ExpressCorp,"
        strT = strT & "DocCompanyName,"
        strT = strT & "Doc1Note,"
        strT = strT & "Doc2Note,"
        strT = strT & "ExpressCorpNo,"
        strT = strT & "ExpressSendDate,"
        strT = strT & "CusDocNumber"

        strT = strT & ") Values("
        strT = strT & lOrderBillID & ","
        strT = strT & lHBillID & ","
        strT = strT & "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strT = strT & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Same stamping as in GetUpdateSQL: the new row gets the service time and parameter 101,
        ' not dtLatestDate or strLatestPersonNo.
        strT = strT & "'" & G_objService.SB_GetTimeNow() & "',"
        strT = strT & "'" & G_objService.LG_GetParaStr(101) & "',"
        strT = strT & lCommitFlag & ","
        strT = strT & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strT = strT & lReturnFlag & ","
        strT = strT & "'" & Format(dtReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strReturnPersonNo) & "',"
        strT = strT & lOverFlag & ","
        strT = strT & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strDocCompanyNo) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strCustomDocNote) & "',"
        strT = strT & lGrantFlag & ","
        strT = strT & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"

        strT = strT & lDocStatus & ","
        strT = strT & lExpressID & ","
        strT = strT & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strExpressCorp) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strDocCompanyName) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strDoc1Note) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strDoc2Note) & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strT = strT & "'" & Format(dtExpressSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strT = strT & "'" & G_objService.SB_FormatSQLString(strCusDocNumber) & "'"

        strT = strT & ")"
        GetInsertSQL = strT
    End Function

    ''' <summary>
    ''' Resets every field to the defaults of a new record: status 0, IDs -1, flags 0, empty text,
    ''' MakingDate Today and other dates 1900-01-01. It writes the fields directly, so no setter
    ''' runs, and it does not touch strErrorMsg.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = 0
        lOrderCustomDocID = -1
        lHBillID = -1
        lOrderBillID = -1
        strCustomDocNo = ""
        strCustomDocCode = ""
        dtMakingDate = Today
        strMakingPersonNo = ""
        ' The 1900-01-01 default is saved as a real date, '1900-01-01 00:00:00', not as a database
        ' null.
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lReturnFlag = 0
        dtReturnDate = CDate("1900-01-01")
        strReturnPersonNo = ""
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strDocCompanyNo = ""
        strCustomDocNote = ""
        lGrantFlag = 0
        dtGrantDate = CDate("1900-01-01")
        strGrantPersonNo = ""

        lDocStatus = 0
        lExpressID = -1
        strExpressCode = ""
        strExpressCorp = ""
        strDocCompanyName = ""
        strDoc1Note = ""
        strDoc2Note = ""
        strExpressCorpNo = ""
        dtExpressSendDate = CDate("1900-01-01")
        strCusDocNumber = ""
    End Sub

    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded, unchanged object (1) becomes dirty (2). New objects (0) stay 0 so they are
    ''' still inserted, an edited object stays 2, and 3 is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0, 2
            Case 1
                lObjStatus = 2
            Case 3
        End Select
    End Sub

    ''' <summary>
    ''' Builds one pipe-separated line of the key IDs, document numbers and the return, over and
    ''' grant groups. Delete writes it to the log.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strT As String

        ' Format of the IDs section, for example "(Delete OrderDoc) -- IDs:15,42,7|" for document
        ' 15, order bill 42 and HBillID 7.
        strT = "(Delete OrderDoc) -- IDs:" & Trim(CStr(lOrderCustomDocID)) & "," & Trim(CStr(lOrderBillID)) & "," & Trim(CStr(lHBillID)) & "|"
        strT = strT & " DocNo=" & Trim(strCustomDocNo) & "," & Trim(strCustomDocCode) & "," & lDocStatus & "|"
        strT = strT & " Rtn=" & lReturnFlag & "," & Trim(CStr(dtReturnDate)) & "," & strReturnPersonNo & "|"
        strT = strT & " Ovr=" & lOverFlag & "," & Trim(CStr(dtOverDate)) & "," & strOverPersonNo & "|"
        strT = strT & " Grt=" & lGrantFlag & "," & dtGrantDate & "," & strGrantPersonNo & "|"
        GetLogString = strT
    End Function

    ''' <summary>
    ''' Runs only when OrderBillID is positive. GetMBLToHBLID's result is stored without any check,
    ''' so the inserted HBillID is whatever it returns.
    ''' </summary>
    Private Sub CheckHBillID()

        ' An HBillID of 0 counts as missing. This is only called on insert, so updates
        ' keep whatever HBillID the record has.
        If lOrderBillID > 0 And lHBillID < 1 Then
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If

    End Sub


End Class
End Namespace
