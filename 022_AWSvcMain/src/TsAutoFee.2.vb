''' <summary>
''' Holds one TsAutoFee row in memory and moves it to and from the database through the shared
''' service object G_objService, which SetService sets only while that service reports a connection.
''' The property setters mark a loaded object as modified through ChangeObjStatus, and SaveToDB uses
''' that status to choose between insert, update or no write. LoadFromDB reads a row by key,
''' CopyFromDB loads a row and then detaches its key so the next save inserts a new row, and Delete
''' removes the row and, when no other row shares its fee group, also the TsInputFee rows of that
''' group. Public database methods report failure by returning False and appending text to
''' ErrorMessage.
''' </summary>
Public Class TsAutoFee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modify updates, LoadFromDB writes nothing, and any other value
    ''' is rejected as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Each failure path appends to this text, and ClearData does not reset it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means the object has no stored row, as after ClearData, CopyFromDB or a successful
    ''' Delete; SaveToDB replaces it with the id the database returns on insert.
    ''' </summary>
    Private lAutoFeeID As Integer

    Private lAutoFeeType As Integer
    Private strCustomerNo As String
    Private strAgentNo As String
    Private strLoadingPortNo As String
    Private strDischargePortNo As String
    Private strDeliveryPortNo As String
    ''' <summary>
    ''' 所有目的港
    ''' </summary>
    ''' <remarks></remarks>
    Private strAllDelPortNos As String
    ''' <summary>
    ''' 费用组编号
    ''' </summary>
    ''' <remarks></remarks>
    Private strFeeGroupNo As String
    ''' <summary>
    ''' 指定船期数量
    ''' </summary>
    ''' <remarks></remarks>
    Private lNominateCount As Integer
    ''' <summary>
    ''' 是否转船
    ''' </summary>
    ''' <remarks></remarks>
    Private lTranshipCount As Integer
    ''' <summary>
    ''' 1-进口, 2-出口, 0-不区分
    ''' </summary>
    ''' <remarks></remarks>
    Private lImExType As Integer
    ''' <summary>
    ''' 1-海运, 2-空运, 0-不区分
    ''' </summary>
    ''' <remarks></remarks>
    Private lAirSeaType As Integer
    '价格ID
    Private lPriceID As Integer
    ''' <summary>
    ''' 周期类型, 0-新生成不考虑周期, 1-新生成考虑周期
    ''' </summary>
    ''' <remarks></remarks>
    Private lWeekType As Integer

    ''' <summary>
    ''' Starts every instance in the New state with AutoFeeID and PriceID at -1, so a first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' On failure the previously stored service stays in place, and the method returns False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status directly without ChangeObjStatus, so a caller can force a state,
            ' for example Modify to make SaveToDB issue an UPDATE.
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get

            ErrorMessage = strErrorMsg

        End Get
    End Property


    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing the key never marks the object
    ''' modified; setting it and then calling LoadFromDB() with no argument loads that key.
    ''' </summary>
    Public Property AutoFeeID() As Integer
        Get

            AutoFeeID = lAutoFeeID

        End Get
        Set(ByVal value As Integer)
            lAutoFeeID = value
        End Set
    End Property



    ''' <summary>
    ''' Same pattern in every data setter below: assigning the current value changes nothing, and a
    ''' different value on a loaded object switches it to Modify so SaveToDB will update.
    ''' </summary>
    Public Property AutoFeeType() As Integer
        Get
            AutoFeeType = lAutoFeeType
        End Get
        Set(ByVal Value As Integer)
            If lAutoFeeType = Value Then Exit Property

            lAutoFeeType = Value

            Call ChangeObjStatus()
        End Set
    End Property


    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Exit Property

            strCustomerNo = Value

            Call ChangeObjStatus()
        End Set
    End Property


    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo = Value Then Exit Property

            strAgentNo = Value

            Call ChangeObjStatus()
        End Set
    End Property


    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo = Value Then Exit Property

            strLoadingPortNo = Value

            Call ChangeObjStatus()
        End Set
    End Property


    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo = Value Then Exit Property

            strDischargePortNo = Value

            Call ChangeObjStatus()
        End Set
    End Property


    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo = Value Then Exit Property

            strDeliveryPortNo = Value

            Call ChangeObjStatus()
        End Set
    End Property


    ''' <summary>
    ''' 所有目的港
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AllDelPortNos() As String
        Get
            AllDelPortNos = strAllDelPortNos
        End Get
        Set(ByVal Value As String)
            ' If this is left empty, CheckData fills it from DeliveryPortNo at save time.
            If strAllDelPortNos = Value Then Exit Property

            strAllDelPortNos = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 费用组编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FeeGroupNo() As String
        Get
            FeeGroupNo = strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            ' If this is empty when a new object is inserted, CheckFeeGroupNo gives it a value
            ' built from the new id.
            If strFeeGroupNo = Value Then Exit Property

            strFeeGroupNo = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 指定船期数量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NominateCount() As Integer
        Get
            Return lNominateCount
        End Get
        Set(ByVal Value As Integer)
            If lNominateCount = Value Then Exit Property

            lNominateCount = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 是否转船
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TranshipCount() As Integer
        Get
            Return lTranshipCount
        End Get
        Set(ByVal Value As Integer)
            If lTranshipCount = Value Then Exit Property

            lTranshipCount = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 1-进口, 2-出口, 0-不区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType = Value Then Exit Property

            lImExType = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 1-海运, 2-空运, 0-不区分
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType = Value Then Exit Property

            lAirSeaType = Value

            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PriceID() As Integer
        Get
            Return lPriceID
        End Get
        Set(ByVal Value As Integer)
            If lPriceID = Value Then Exit Property

            lPriceID = Value

            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WeekType() As Integer
        Get
            Return lWeekType
        End Get
        Set(ByVal Value As Integer)
            If lWeekType = Value Then Exit Property

            lWeekType = Value

            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' A negative or omitted key means the current AutoFeeID is used; if that is also negative the
    ''' method returns the default False without touching data or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lAutoFeeID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB returns False with no message when the key has no row, so a missing
            ' row and a read error both end at L1.
            If LoadDataFromDB(lKey) Then
                lAutoFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the fields directly and bypasses the setters, so the status is set
        ' only here, once the whole row is in memory.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB

        Exit Function
L1:
        ' On any failure the object is wiped back to a new, empty state with AutoFeeID -1 rather
        ' than keeping a partly read row.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function


    ''' <summary>
    ''' Produces an unsaved duplicate of a row: after success AutoFeeID is -1 and the status is New,
    ''' so SaveToDB inserts a separate row. FeeGroupNo is kept, so the copy joins the same fee group
    ''' instead of getting a generated one.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lAutoFeeID
        If lKey < 0 Then
            ' Returns the default False with no message when neither the argument nor the current
            ' id gives a key.
            Exit Function
        Else
            ' When the object already holds that row unchanged since loading, no read is needed
            ' and only the key and status are reset.
            If lKey = lAutoFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB Then
                lAutoFeeID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSNew
                CopyFromDB = True
            Else
                If LoadFromDB(lKey) Then
                    lAutoFeeID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' CheckData runs before the SQL is built so that an empty AllDelPortNos is stored with the
    ''' delivery port's value.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Call CheckData()

            Dim strSQL As String

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysOSNew
                    strSQL = GetInsertSQL()

                    ' The database assigns the key; a result of 0 or below is treated as a failed
                    ' insert.
                    lAutoFeeID = G_objService.DB_GetInsertID(strSQL, False)

                    If lAutoFeeID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB
                        '更新费用组编号
                        Call CheckFeeGroupNo()
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysOSModify
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' A loaded object with no changes needs no write and still counts as saved.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB
                    SaveToDB = True
                ' Catches sysOSHandInput and any other status that has no save path.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1


            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    ''' <summary>
    ''' A negative or omitted key falls back to the current AutoFeeID; if both are negative the
    ''' method fails with a message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lAutoFeeID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            Dim strSQL As String

            '删除目的港下的费用
            Dim cmdGrp As New ADODB.Command
            Dim rsGrp As ADODB.Recordset
            cmdGrp.ActiveConnection = G_objService.DBConnection
            ' Both parameters carry the same key, so the query finds other rows in the same fee
            ' group as the row being deleted. For example, with rows 5 and 9 in one group,
            ' deleting 5 finds row 9 and keeps the group's TsInputFee rows; deleting 9 later finds
            ' none and removes them.
            cmdGrp.CommandText = "Select 1 From TsAutoFee A,TsAutoFee B Where B.FeeGroupNo=A.FeeGroupNo And A.AutoFeeID=? And B.AutoFeeID<>?"
            cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@AutoFeeID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@OtherID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            rsGrp = cmdGrp.Execute()
            strSQL = ""
            ' This statement must come first in the batch because it finds the group through the
            ' TsAutoFee row that the second statement deletes.
            If rsGrp.EOF Then strSQL = "Delete TsInputFee From TsInputFee,TsAutoFee Where TsInputFee.FeeGroupNo=TsAutoFee.FeeGroupNo and TsAutoFee.AutoFeeID= " & lKey & vbCrLf
            rsGrp.Close()

            ' Both statements, when present, go to the database as one batch in a single
            ' DB_ExecUpdateSQL call.
            strSQL = strSQL & "Delete From TsAutoFee Where AutoFeeID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSNew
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

        ' The object is cleared even when lKey named a different row than the one it holds.
        Call ClearData(False)

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Reads the row into the fields through the service's SB_MyVal and SB_MyTrim helpers. It
    ''' changes neither lAutoFeeID nor lObjStatus, which LoadFromDB sets after success.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objADORs As ADODB.Recordset
        objADORs = G_objService.DB_ExecSelectSQL("Select * From TsAutoFee Where AutoFeeID = " & lKey, False)

        ' An empty result returns False without setting any error text.
        If objADORs.EOF Then
            objADORs.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lAutoFeeType = CInt(G_objService.SB_MyVal(objADORs("AutoFeeType").Value))
        strCustomerNo = G_objService.SB_MyTrim(objADORs("CustomerNo").Value)
        strAgentNo = G_objService.SB_MyTrim(objADORs("AgentNo").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(objADORs("LoadingPortNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(objADORs("DischargePortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(objADORs("DeliveryPortNo").Value)
        strAllDelPortNos = G_objService.SB_MyTrim(objADORs("AllDelPortNos").Value)
        strFeeGroupNo = G_objService.SB_MyTrim(objADORs("FeeGroupNo").Value)
        lNominateCount = CInt(G_objService.SB_MyVal(objADORs("NominateCount").Value))
        lTranshipCount = CInt(G_objService.SB_MyVal(objADORs("TranshipCount").Value))
        lImExType = CInt(G_objService.SB_MyVal(objADORs("ImExType").Value))
        lAirSeaType = CInt(G_objService.SB_MyVal(objADORs("AirSeaType").Value))
        lPriceID = CInt(G_objService.SB_MyVal(objADORs("PriceID").Value))
        lWeekType = CInt(G_objService.SB_MyVal(objADORs("WeekType").Value))
        objADORs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was opened, since the error may have been raised
        ' before or after it was created.
        If Not objADORs Is Nothing AndAlso objADORs.State <> ADODB.ObjectStateEnum.adStateClosed Then objADORs.Close()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' String fields are quoted after passing through SB_FormatSQLString, and numbers are inlined.
    ''' The WHERE clause uses lAutoFeeID, so it is only meaningful for an object that was loaded or
    ''' inserted.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update TsAutoFee Set "
        strSQL = strSQL & "AutoFeeType=" & lAutoFeeType & ","
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQL = strSQL & "NominateCount=" & lNominateCount & ","
        strSQL = strSQL & "TranshipCount=" & lTranshipCount & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "PriceID=" & lPriceID & ","
        strSQL = strSQL & "WeekType=" & lWeekType
        strSQL = strSQL & " Where AutoFeeID=" & lAutoFeeID

        Return strSQL
    End Function



    ''' <summary>
    ''' AutoFeeID is left out so the database assigns it; the column list and the value list must
    ''' stay in the same order. A new column also needs GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsAutoFee ("

        strSQL = strSQL & "AutoFeeType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "AllDelPortNos,"
        strSQL = strSQL & "FeeGroupNo,"
        strSQL = strSQL & "NominateCount,"
        strSQL = strSQL & "TranshipCount,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "PriceID,"
        strSQL = strSQL & "WeekType"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lAutoFeeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQL = strSQL & lNominateCount & ","
        strSQL = strSQL & lTranshipCount & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lPriceID & ","
        strSQL = strSQL & lWeekType

        strSQL = strSQL & ")"

        Return strSQL
    End Function


    ''' <summary>
    ''' Resets every field to the defaults of a new object, including status New and key -1, so a
    ''' following SaveToDB would insert.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSNew

        lAutoFeeID = -1

        lAutoFeeType = 0
        strCustomerNo = ""
        strAgentNo = ""
        strLoadingPortNo = ""
        strDischargePortNo = ""
        strDeliveryPortNo = ""
        strAllDelPortNos = ""
        strFeeGroupNo = ""
        lNominateCount = 0
        lTranshipCount = 0
        lImExType = 0
        lAirSeaType = 0
        lPriceID = -1
        lWeekType = 0

    End Sub
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Only a loaded object becomes Modify; a New object stays New so it is still inserted, and
    ''' Modify and sysOSHandInput are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysOSNew

            Case CalvoBex.SysConst.SysObjStatusConstants.sysOSModify

            Case CalvoBex.SysConst.SysObjStatusConstants.sysOSLoadFromDB
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOSModify

            Case CalvoBex.SysConst.SysObjStatusConstants.sysOSHandInput

        End Select

    End Sub

    ''' <summary>
    ''' Runs only after an insert. Because the row was already written with an empty group, the
    ''' generated number needs its own UPDATE; a group given by the caller or kept by CopyFromDB is
    ''' left untouched.
    ''' </summary>
    Private Sub CheckFeeGroupNo()
        If Len(strFeeGroupNo) = 0 Then
            strFeeGroupNo = "ATF" & lAutoFeeID.ToString
            Dim strSQL As String
            strSQL = "Update TsAutoFee Set FeeGroupNo='" & strFeeGroupNo & "' Where AutoFeeID=" & lAutoFeeID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    ''' <summary>
    ''' For example, DeliveryPortNo "X" with an empty AllDelPortNos becomes "X". The status is not
    ''' changed here, so on a loaded, unmodified object the filled value stays in memory only.
    ''' </summary>
    Private Sub CheckData()
        If strAllDelPortNos.Length = 0 Then
            strAllDelPortNos = strDeliveryPortNo
        End If
    End Sub


End Class
