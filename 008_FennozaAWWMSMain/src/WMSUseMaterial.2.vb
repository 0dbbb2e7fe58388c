' Wraps one row of the WMSUseMaterial table as an object. It loads, copies, inserts, updates and
' deletes that row through the shared G_objService connection. A status field records where the
' object stands: New means the next save inserts, Validate means it matches the database, and
' Update means it has unsaved edits. The property setters move Validate to Update. SaveToDB
' chooses its SQL from that status, and a successful load or save returns it to Validate.
' SetService must be given a connected service before any database method is called.
Option Strict Off
Option Explicit On


Public Class WMSUseMaterial
    Inherits CalvoBex.SysBaseCargo

    '对象状态
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
    '错误信息
    Dim strErrorMsg As String = ""


    ''' <summary>
    ''' -1 after ClearData means no database row; LoadFromDB, Delete and GetUpdateSQL use it as the
    ''' row key.
    ''' </summary>
    Dim lWMSMaterialID As Integer
    Dim lMTInnerType As Integer
    Dim lMTMainID As Integer
    Dim lMTSubID As Integer
    Dim strMaterialNo As String
    Dim strUserNo As String
    Dim cUseCount As Decimal
    Dim cUseFee As Decimal
    Dim dtMakingDate As DateTime
    Dim strMakingPersonNo As String
    Dim strMaterialNote As String
    Dim cUnitPrice As Decimal


    ''' <summary>
    ''' Starts every instance with the same defaults as a cleared object, with status New.
    ''' </summary>
    Sub New()

        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise the previously held
    ''' G_objService is left unchanged and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False

        End If

    End Function

    ''' <summary>
    ''' The setter assigns directly and does not go through ChangeObjStatus, so a caller can force
    ''' any status, including one that SaveToDB will reject.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not mark the object as changed, yet it selects the
    ''' row that a later update, load or delete acts on.
    ''' </summary>
    Public Property WMSMaterialID() As Integer
        Get
            WMSMaterialID = lWMSMaterialID
        End Get
        Set(ByVal Value As Integer)
            lWMSMaterialID = Value
        End Set
    End Property

    Public Property MTInnerType() As Integer
        Get
            MTInnerType = lMTInnerType
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: only a real change calls ChangeObjStatus.
            ' For example, after loading row 5, setting MTInnerType to its current value keeps the
            ' status at Validate, and a different value moves it to Update.
            If lMTInnerType <> Value Then
                lMTInnerType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MTMainID() As Integer
        Get
            MTMainID = lMTMainID
        End Get
        Set(ByVal Value As Integer)
            If lMTMainID <> Value Then
                lMTMainID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MTSubID() As Integer
        Get
            MTSubID = lMTSubID
        End Get
        Set(ByVal Value As Integer)
            If lMTSubID <> Value Then
                lMTSubID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MaterialNo() As String
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal Value As String)
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property UserNo() As String
        Get
            UserNo = strUserNo
        End Get
        Set(ByVal Value As String)
            If strUserNo <> Value Then
                strUserNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property UseCount() As Decimal
        Get
            UseCount = cUseCount
        End Get
        Set(ByVal Value As Decimal)
            If cUseCount <> Value Then
                cUseCount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property UseFee() As Decimal
        Get
            UseFee = cUseFee
        End Get
        Set(ByVal Value As Decimal)
            If cUseFee <> Value Then
                cUseFee = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MaterialNote() As String
        Get
            MaterialNote = strMaterialNote
        End Get
        Set(ByVal Value As String)
            If strMaterialNote <> Value Then
                strMaterialNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' With no argument, reloads the current ID. On a missing row, a lost connection or a runtime
    ''' error it clears all fields, so a failed load leaves a blank New object rather than stale
    ''' values.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo LoadErr

        If lKey < 0 Then lKey = lWMSMaterialID
        ' The function's return value is still its default of False here, so a negative key fails
        ' without setting any message.
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False with no message when no row matches the key, so a
            ' missing row reaches LoadErr and is reported only by the False result.
            If Not LoadDataFromDB(lKey) Then GoTo LoadErr
            lWMSMaterialID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadErr

        End If

        ' Because LoadDataFromDB writes the fields directly, the status is still whatever it was
        ' before the load; this line marks the freshly loaded data as matching the database.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate
        Exit Function

LoadErr:
        Call ClearData()
        strErrorMsg = strErrorMsg & ERR.Description

        Return False


    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate of a row. The field values are kept, the ID becomes -1 and the
    ''' status becomes New, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lWMSMaterialID
        If lKey < 0 Then
            Return False
        Else
            ' The same row is already loaded and unchanged, so no reload: the key drops to -1 and
            ' the status flips to New. The insert in SaveToDB then sets the new ID.
            If lKey = lWMSMaterialID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate Then
                lWMSMaterialID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                Return True
            Else
                ' A different key, or a current row with pending edits, is reloaded first; any
                ' unsaved edits on this object are discarded.
                If LoadFromDB(lKey) Then
                    lWMSMaterialID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to its status. New inserts and takes the new ID, Update rewrites
    ''' the row by ID, and Validate does nothing but still returns True. Every successful path
    ''' leaves the status at Validate.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo SaveErr

        strErrorMsg = ""
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The returned ID replaces the -1 key. An ID of zero or less counts as a
                    ' failed insert, and in that case the object keeps that value as its ID while
                    ' the status stays New.
                    lWMSMaterialID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWMSMaterialID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveErr
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Update
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveErr
                    End If


                ' There are no unsaved changes, so nothing is sent to the database; control leaves
                ' the Select and reaches the Exit at SaveOK with True.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate
                    SaveToDB = True

                ' InValidate, or any other status value set through the ObjStatus property, cannot
                ' be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveErr


            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveErr

        End If

SaveOK:
        Exit Function

SaveErr:
        strErrorMsg = strErrorMsg & ERR.Description

        Return False


    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when no key is given. On success the object
    ''' is cleared, so afterwards it holds a blank New record whichever key was used.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo DeleteErr

        If lKey < 0 Then lKey = lWMSMaterialID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is concatenated as a plain number with no quoting.
            strSQL = "Delete From WMSUseMaterial Where WMSMaterialID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteErr

            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteErr

        End If

        ' Reached only after a successful delete; it resets every field, including the ID, to -1.
        Call ClearData()
        Exit Function

DeleteErr:
        strErrorMsg = strErrorMsg & ERR.Description

        Return False


    End Function

    ''' <summary>
    ''' Reads one row by key into the fields. The ID field itself is left for LoadFromDB to set.
    ''' Each column passes through the service's conversion helpers before it is stored.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset

        On Error GoTo LoadErr

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSUseMaterial Where WMSMaterialID = " & lKey, False)

        ' No matching row is not treated as an error: the recordset is closed and False is
        ' returned without any message.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If


        LoadDataFromDB = True
        ' The backing fields are assigned directly instead of through the properties, so loading
        ' does not trigger ChangeObjStatus.
        lMTInnerType = G_objService.SB_MyVal(rsTemp.Fields("MTInnerType").Value)
        lMTMainID = G_objService.SB_MyVal(rsTemp.Fields("MTMainID").Value)
        lMTSubID = G_objService.SB_MyVal(rsTemp.Fields("MTSubID").Value)
        strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
        strUserNo = G_objService.SB_MyTrim(rsTemp.Fields("UserNo").Value)
        cUseCount = G_objService.SB_MyVal(rsTemp.Fields("UseCount").Value)
        cUseFee = G_objService.SB_MyVal(rsTemp.Fields("UseFee").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        strMaterialNote = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNote").Value)
        cUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice").Value)
        rsTemp.Close()


        Exit Function

LoadErr:
        strErrorMsg = strErrorMsg & ERR.Description
        ' The recordset is closed only if it was created and is still open, because the error may
        ' occur before the select returns or after the close has already run.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()

        Return False

    End Function

    ''' <summary>
    ''' Builds an UPDATE for every data column, keyed by the current ID. Text values are wrapped in
    ''' quotes after passing through SB_FormatSQLString, numbers are concatenated as they are, and
    ''' the date is quoted in a fixed format.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSUseMaterial Set "
        strSQL = strSQL & "MTInnerType=" & lMTInnerType & ","
        strSQL = strSQL & "MTMainID=" & lMTMainID & ","
        strSQL = strSQL & "MTSubID=" & lMTSubID & ","
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "UserNo='" & G_objService.SB_FormatSQLString(strUserNo) & "',"
        strSQL = strSQL & "UseCount=" & cUseCount & ","
        strSQL = strSQL & "UseFee=" & cUseFee & ","
        ' A fixed year-month-day, 24-hour layout; the default date of 1900-01-01 after ClearData
        ' is written as 1900-01-01 00:00:00.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MaterialNote='" & G_objService.SB_FormatSQLString(strMaterialNote) & "',"
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ""
        strSQL = strSQL & " Where WMSMaterialID=" & lWMSMaterialID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Lists the same columns as GetUpdateSQL but leaves out WMSMaterialID, which comes back from
    ''' DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSUseMaterial ("
        strSQL = strSQL & "MTInnerType,"
        strSQL = strSQL & "MTMainID,"
        strSQL = strSQL & "MTSubID,"
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "UserNo,"
        strSQL = strSQL & "UseCount,"
        strSQL = strSQL & "UseFee,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MaterialNote,"
        strSQL = strSQL & "UnitPrice"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMTInnerType & ","
        strSQL = strSQL & lMTMainID & ","
        strSQL = strSQL & lMTSubID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserNo) & "',"
        strSQL = strSQL & cUseCount & ","
        strSQL = strSQL & cUseFee & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNote) & "',"
        strSQL = strSQL & cUnitPrice & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Restores the defaults that the constructor also uses. The ID, MTMainID and MTSubID become
    ''' -1, MTInnerType and the amounts become 0, and the strings become empty. The status is set to
    ''' New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New

        lWMSMaterialID = -1
        lMTInnerType = 0
        lMTMainID = -1
        lMTSubID = -1
        strMaterialNo = ""
        strUserNo = ""
        cUseCount = 0
        cUseFee = 0
        ' A fixed placeholder date, so that a record that was never filled still produces a valid
        ' date literal in the INSERT and UPDATE statements.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strMaterialNote = ""
        cUnitPrice = 0

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Called by every data setter on a real change. Only Validate becomes Update. New stays New so
    ''' that the save still inserts, Update stays Update, and InValidate stays InValidate, which
    ''' SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_InValidate

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_New

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Update

            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Validate
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatus_Update
        End Select

    End Sub


End Class
