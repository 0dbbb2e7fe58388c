Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst


Public Class PriTrkMain
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Same state flow as PriTrkFeeOP: New inserts, OldData updates, Data skips the write, and the
    ''' setters move Data to OldData.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means no stored row. It is the default key for LoadFromDB, CopyFromDB and
    ''' Delete, and the WHERE key of the update.
    ''' </summary>
    Private lPriTrkMainID As Integer
    ''' <summary>
    ''' Link to a PriTrkFeeOP row. SaveToDB may create and link that row, and Delete removes it
    ''' together with this record; values below 1 count as no link.
    ''' </summary>
    Private lPriTrkFeeOPID As Integer
    Private lPriTrkMainType As Integer
    Private strMainProvinceNo As String
    Private strMainCityNo As String
    Private strMainAreaNo As String
    Private strMainAddr As String
    Private strPriTrkMainNote As String

    ''' <summary>
    ''' Starts blank and New through ClearData, and SetService must be called before any database
    ''' method.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' The service is taken only if it is connected; on False the earlier G_objService stays in
    ''' place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' Setting this directly skips ChangeObjStatus, so a caller can force Data to suppress a save
    ''' or OldData to force an update.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lNewValue As SysObjStatusConstants)
            If lObjStatus <> lNewValue Then
                lObjStatus = lNewValue
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' The key setter does not mark the object changed; it only chooses which row later loads,
    ''' deletes and updates use.
    ''' </summary>
    Public Property PriTrkMainID() As Integer
        Get
            PriTrkMainID = lPriTrkMainID
        End Get
        Set(ByVal lNewValue As Integer)
            lPriTrkMainID = lNewValue
        End Set
    End Property

    ''' <summary>
    ''' Changing the link moves a loaded record to OldData, so the next SaveToDB writes the new
    ''' link.
    ''' </summary>
    Public Property PriTrkFeeOPID() As Integer
        Get
            PriTrkFeeOPID = lPriTrkFeeOPID
        End Get
        Set(ByVal lNewValue As Integer)
            If lPriTrkFeeOPID <> lNewValue Then
                lPriTrkFeeOPID = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkMainType() As String
        Get
            PriTrkMainType = lPriTrkMainType
        End Get
        Set(ByVal strNewValue As String)
            If lPriTrkMainType <> Val(strNewValue) Then
                lPriTrkMainType = Val(strNewValue)
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainProvinceNo() As String
        Get
            MainProvinceNo = strMainProvinceNo
        End Get
        Set(ByVal strNewValue As String)
            If strMainProvinceNo <> strNewValue Then
                strMainProvinceNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainCityNo() As String
        Get
            MainCityNo = strMainCityNo
        End Get
        Set(ByVal strNewValue As String)
            If strMainCityNo <> strNewValue Then
                strMainCityNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainAreaNo() As String
        Get
            MainAreaNo = strMainAreaNo
        End Get
        Set(ByVal strNewValue As String)
            If strMainAreaNo <> strNewValue Then
                strMainAreaNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainAddr() As String
        Get
            MainAddr = strMainAddr
        End Get
        Set(ByVal strNewValue As String)
            If strMainAddr <> strNewValue Then
                strMainAddr = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriTrkMainNote() As String
        Get
            PriTrkMainNote = strPriTrkMainNote
        End Get
        Set(ByVal strNewValue As String)
            If strPriTrkMainNote <> strNewValue Then
                strPriTrkMainNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads by key, or by the current ID when no key is given. A negative key returns False
    ''' untouched. Any other failure runs ClearData, leaving the object New with ID -1, and only a
    ''' successful read stores the key and sets Data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect() = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        If LoadDataFromDB(lKey) = True Then
            lPriTrkMainID = lKey
            LoadFromDB = True
        Else
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.SysObjStatusData
        Exit Function

L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Makes the stored row a template for a new record by dropping its key and setting New. The
    ''' fee-rule link is kept, so the copy and its source point at the same PriTrkFeeOP row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When the same unchanged row is already loaded, the key becomes -1 and the state New;
        ' SaveToDB sets the inserted key.
        If lKey = lPriTrkMainID And lObjStatus = SysObjStatusConstants.SysObjStatusData Then
            lPriTrkMainID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        If LoadFromDB(lKey) = True Then
            lPriTrkMainID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' New inserts, OldData updates by lPriTrkMainID, Data returns True without SQL, and any other
    ''' state fails. Only the New path can also create a fee-rule row.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Dim strSQL As String

        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                ' An unlinked new record gets a fresh fee-rule row first, but only when system
                ' value 21100 evaluates to 0. If that save fails, the link stays below 1 and the
                ' main row is still inserted.
                If lPriTrkFeeOPID < 1 Then
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21100)) = 0 Then
                        ' The fee-rule row comes straight from the constructor, so its amounts are
                        ' 0 and its main and detail links are -1; it is not pointed back at this
                        ' record.
                        Dim objFeeOP As New PriTrkFeeOP
                        Call objFeeOP.SetService(G_objService)
                        If objFeeOP.SaveToDB() = True Then
                            lPriTrkFeeOPID = objFeeOP.PriTrkFeeOPID
                        End If
                    End If
                End If

                ' The insert runs after the fee-rule step, so a newly created link is part of the
                ' inserted values.
                strSQL = GetInsertSQL()
                lPriTrkMainID = G_objService.DB_GetInsertID(strSQL, False)
                ' Only a generated key above 0 counts as success. Otherwise that value stays in
                ' lPriTrkMainID and the state stays New.
                If lPriTrkMainID > 0 Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusData
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case SysObjStatusConstants.SysObjStatusOldData
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusData
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            Case SysObjStatusConstants.SysObjStatusData
                SaveToDB = True
                Exit Function
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' A negative key after the fallback to the current ID fails with a message before any SQL. A
    ''' successful delete ends in ClearData whichever row was named.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lPriTrkMainID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then

            ' Re-reads the target row so lPriTrkFeeOPID holds that row's link. If no row is found,
            ' no fee-rule row is deleted.
            Dim bFound As Boolean
            bFound = LoadDataFromDB(lKey)

            Dim strSQL As String
            strSQL = "Delete From PriTrkMain Where PriTrkMainID= " & lKey
            ' Both deletes are sent as one batch separated by a line break. For example, key 7
            ' with link 15 removes record 7 and fee-rule row 15 in a single call. The fee-rule row
            ' is kept while another record still links to it.
            If bFound And lPriTrkFeeOPID > 0 Then
                Dim cmdLink As New ADODB.Command
                Dim rsLink As ADODB.Recordset
                cmdLink.ActiveConnection = G_objService.DBConnection
                cmdLink.CommandText = "Select Count(*) From PriTrkMain Where PriTrkFeeOPID=? And PriTrkMainID<>?"
                cmdLink.Parameters.Append(cmdLink.CreateParameter("@PriTrkFeeOPID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lPriTrkFeeOPID))
                cmdLink.Parameters.Append(cmdLink.CreateParameter("@PriTrkMainID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                rsLink = cmdLink.Execute()
                If G_objService.SB_MyVal(rsLink.Fields(0).Value) = 0 Then
                    strSQL = strSQL & vbCrLf & "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & lPriTrkFeeOPID
                End If
                rsLink.Close()
            End If

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew                    '// 赋予对象新状态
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

        ' Reached only after a successful delete; it blanks the object, including the link just
        ' read.
        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies one row's columns into the fields without changing the state or the key. An empty
    ''' result returns False with no message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From PriTrkMain Where PriTrkMainID = " & lKey, False)

        If rs.EOF = True Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lPriTrkFeeOPID = G_objService.SB_MyVal(rs.Fields("PriTrkFeeOPID").Value)
        lPriTrkMainType = G_objService.SB_MyVal(rs.Fields("PriTrkMainType").Value)
        strMainProvinceNo = G_objService.SB_MyTrim(rs.Fields("MainProvinceNo").Value)
        strMainCityNo = G_objService.SB_MyTrim(rs.Fields("MainCityNo").Value)
        strMainAreaNo = G_objService.SB_MyTrim(rs.Fields("MainAreaNo").Value)
        strMainAddr = G_objService.SB_MyTrim(rs.Fields("MainAddr").Value)
        strPriTrkMainNote = G_objService.SB_MyTrim(rs.Fields("PriTrkMainNote").Value)
        rs.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update PriTrkMain Set "
        strSQL = strSQL & "PriTrkFeeOPID=" & lPriTrkFeeOPID & ","
        ' PriTrkMainType is written without quotes, like a number, although it passes through
        ' SB_FormatSQLString.
        strSQL = strSQL & "PriTrkMainType=" & G_objService.SB_FormatSQLString(lPriTrkMainType) & ","
        strSQL = strSQL & "MainProvinceNo='" & G_objService.SB_FormatSQLString(strMainProvinceNo) & "',"
        strSQL = strSQL & "MainCityNo='" & G_objService.SB_FormatSQLString(strMainCityNo) & "',"
        strSQL = strSQL & "MainAreaNo='" & G_objService.SB_FormatSQLString(strMainAreaNo) & "',"
        strSQL = strSQL & "MainAddr='" & G_objService.SB_FormatSQLString(strMainAddr) & "',"
        strSQL = strSQL & "PriTrkMainNote='" & G_objService.SB_FormatSQLString(strPriTrkMainNote) & "'"
        strSQL = strSQL & " Where PriTrkMainID=" & lPriTrkMainID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. The key column is omitted;
    ''' its value comes back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into PriTrkMain ("
        strSQL = strSQL & "PriTrkFeeOPID,"
        strSQL = strSQL & "PriTrkMainType,"
        strSQL = strSQL & "MainProvinceNo,"
        strSQL = strSQL & "MainCityNo,"
        strSQL = strSQL & "MainAreaNo,"
        strSQL = strSQL & "MainAddr,"
        strSQL = strSQL & "PriTrkMainNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriTrkFeeOPID & ","
        strSQL = strSQL & G_objService.SB_FormatSQLString(lPriTrkMainType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriTrkMainNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets everything to blank and New, setting the key and the fee-rule link to -1 and the type
    ''' to 0.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lPriTrkMainID = -1
        lPriTrkFeeOPID = -1
        lPriTrkMainType = 0
        strMainProvinceNo = ""
        strMainCityNo = ""
        strMainAreaNo = ""
        strMainAddr = ""
        strPriTrkMainNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Data becomes OldData. New stays New so an unsaved record still inserts, and OldData and
    ''' OldNew are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusOldData
            Case SysObjStatusConstants.SysObjStatusData
                lObjStatus = SysObjStatusConstants.SysObjStatusOldData
            Case SysObjStatusConstants.SysObjStatusOldNew

        End Select
    End Sub

End Class
