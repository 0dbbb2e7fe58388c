Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Imports CalvoBex.SysBaseCargo

''' <summary>
''' Holds one processing job header as fields that mirror a WMSMTProcess row: the BOM code and
''' names, the target cargo, package and quantity, the customer and the warehouse. Besides loading
''' and saving, it refuses to save a duplicate non-empty BomCode. It also refuses to delete a job
''' that WMSInPreItem still refers to, and a delete removes the job's WMSMTPrcDetail lines as well.
''' </summary>
Public Class WMSMTProcess
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Save state. NEW1 makes SaveToDB insert, CHANGE makes it update, BOTH means nothing needs
    ''' writing, and any other value fails.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.NEW1
    ''' <summary>
    ''' Fixed messages overwrite this text and runtime errors are appended to it. A successful call
    ''' does not reset it.
    ''' </summary>
    Private strErrorMsg As String = ""

    Public Sub New()
        ' A new job starts from ClearData's defaults: ID -1, ValidFlag 1, CargoQty 1, and status
        ' NEW1.
        SetDefaultNew()
    End Sub

    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected server replaces G_objService, which every load, save, delete and check
        ' below relies on.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus. Forcing NEW1 makes the next
            ' save an insert.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Primary key, where -1 means not yet stored. Detail lines refer to their job through this
    ''' same WMSProcessID value.
    ''' </summary>
    Private lWMSProcessID As Integer

    Property WMSProcessID() As Integer
        Get
            Return lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object CHANGE, because GetUpdateSQL uses it only
            ' in the WHERE clause.
            lWMSProcessID = Value
        End Set
    End Property
    ''' <summary>
    ''' Checked for uniqueness across WMSMTProcess on every insert and every update, unless it is
    ''' empty.
    ''' </summary>
    Private strBomCode As String

    Property BomCode() As String
        Get
            Return strBomCode
        End Get
        Set(ByVal Value As String)
            ' Each data setter changes the status only when the value really differs, so assigning
            ' an equal value keeps a loaded job in BOTH.
            If (strBomCode <> Value) Then
                strBomCode = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strRemberCode As String

    Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If (strRemberCode <> Value) Then
                strRemberCode = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBomNameC As String

    Property BomNameC() As String
        Get
            Return strBomNameC
        End Get
        Set(ByVal Value As String)
            If (strBomNameC <> Value) Then
                strBomNameC = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strBomNameE As String

    Property BomNameE() As String
        Get
            Return strBomNameE
        End Get
        Set(ByVal Value As String)
            If (strBomNameE <> Value) Then
                strBomNameE = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ClearData sets this to 1, so a new job starts with 1 here.
    ''' </summary>
    Private lValidFlag As Integer

    Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If (lValidFlag <> Value) Then
                lValidFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lProcessType As Integer

    Property ProcessType() As Integer
        Get
            Return lProcessType
        End Get
        Set(ByVal Value As Integer)
            If (lProcessType <> Value) Then
                lProcessType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strProcessNote As String

    Property ProcessNote() As String
        Get
            Return strProcessNote
        End Get
        Set(ByVal Value As String)
            If (strProcessNote <> Value) Then
                strProcessNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 1900-01-01. It is written to SQL as text in the form yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private dtMakingDate As DateTime

    Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strMakingPersonNo As String

    Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCargoNo As String

    Property CargoNo() As String
        Get
            Return strCargoNo
        End Get
        Set(ByVal Value As String)
            If (strCargoNo <> Value) Then
                strCargoNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds a string value. It is read with SB_MyTrim and written as a quoted, escaped literal.
    ''' </summary>
    Private lPackageID As String

    Property PackageID() As String
        Get
            Return lPackageID
        End Get
        Set(ByVal Value As String)
            If (lPackageID <> Value) Then
                lPackageID = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB raises any value of zero or below to 1 before writing. ClearData also starts it at
    ''' 1.
    ''' </summary>
    Private cCargoQty As Decimal

    Property CargoQty() As Decimal
        Get
            Return cCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If (cCargoQty <> Value) Then
                cCargoQty = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strPackageNo As String

    Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If (strPackageNo <> Value) Then
                strPackageNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCustomerNo As String

    Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If (strCustomerNo <> Value) Then
                strCustomerNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strWareHouseNo As String

    Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If (strWareHouseNo <> Value) Then
                strWareHouseNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 按照附带的关键字从数据库建立当前对象
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bFlag As Boolean

        ' A negative argument, including the default -1, reloads the object's own key. If that key
        ' is negative too, the function returns False and leaves the fields untouched.
        If lKey < 0 Then
            lKey = lWMSProcessID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        '读取数据
        bFlag = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after LoadDataFromDB has read every column, because
                ' LoadDataFromDB itself never sets it.
                lWMSProcessID = lKey
                bFlag = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' A successful load marks the data as matching the database, so an immediate SaveToDB
        ' writes nothing.
        lObjStatus = SysObjStatusConstants.BOTH
        LoadFromDB = bFlag
        Exit Function
' Any failure wipes the object back to a blank NEW1 job with ID -1.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '以上调用了下列代码

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean

        If lKey < 0 Then
            lKey = lWMSProcessID
        End If
        If lKey < 0 Then Exit Function

        ' When this row is already loaded, the ID is dropped to -1 and the object switched to NEW1
        ' without rereading. The copy keeps its BomCode, so the insert is rejected as a duplicate
        ' unless a non-empty code is changed first. For example, after loading job 7 with code A1,
        ' CopyFromDB then SaveToDB finds row 7 and fails.
        If lKey = lWMSProcessID And lObjStatus = SysObjStatusConstants.BOTH Then
            lWMSProcessID = -1
            lObjStatus = SysObjStatusConstants.NEW1
            Return True
        End If

        bFlag = LoadFromDB(lKey)
        If bFlag Then
            ' After a fresh load the ID is dropped to -1, so the next save inserts and receives a
            ' new key.
            lWMSProcessID = -1
            lObjStatus = SysObjStatusConstants.NEW1
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bFlag As Boolean
        Dim strSQL As String

        ' The quantity is corrected on the field directly, so the status does not change. For
        ' example, a loaded row holding CargoQty 0 stays in BOTH: the object now shows 1, nothing
        ' is written, and the database keeps 0. This correction happens even when there is no
        ' connection.
        If cCargoQty <= 0 Then
            cCargoQty = 1
        End If

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.NEW1
                    ' For an insert, any existing row with the same code blocks the save. The
                    ' method returns at once with status NEW1 and a fixed message, and no runtime
                    ' error text is appended.
                    If SubCheckUnique(strBomCode) = False Then
                        strErrorMsg = "BOM编号不能重复!"
                        Return False
                    End If

                    strSQL = GetInsertSQL()
                    lWMSProcessID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWMSProcessID > 0 Then
                        lObjStatus = SysObjStatusConstants.BOTH
                        bFlag = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.CHANGE
                    ' For an update, the job's own row is excluded through an extra condition. Row
                    ' 7 keeping code A1 while other fields change passes, but switching row 7 to a
                    ' code held by row 9 fails.
                    If SubCheckUnique(strBomCode, " And WMSProcessID!=" & CStr(lWMSProcessID)) = False Then
                        strErrorMsg = "BOM编号不能重复!"
                        Return False
                    End If

                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.BOTH
                        bFlag = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' The job is unchanged since the last load or save, so no SQL is sent.
                Case SysObjStatusConstants.BOTH
                    bFlag = True
                ' STOP or any unknown status cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bFlag
        Exit Function
' The current runtime error description is appended after any fixed message that was set before
' the jump.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '从数据库删除现关键字对应的数据 
        On Error GoTo L1
        Dim bFlag As Boolean
        Dim strSQL As String

        ' Passing a different key deletes that job, and this object is still cleared afterwards.
        If lKey < 0 Then
            lKey = lWMSProcessID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bFlag = False

        If G_objService.DB_IsConnect Then
            ' SubCheckDelete has already set the message when it refuses, so the method returns
            ' False at once and nothing is deleted.
            If SubCheckDelete(lKey) Then
            Else
                Return False
            End If

            ' Two DELETE statements are sent as one batch separated by CRLF: the job row, then
            ' every detail line carrying its WMSProcessID. A single DB_ExecUpdateSQL result
            ' reports on both.
            strSQL = "Delete From WMSMTProcess Where WMSProcessID= " & CStr(lKey) & vbCrLf
            strSQL = strSQL & "Delete From WMSMTPrcDetail Where WMSProcessID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.NEW1
                bFlag = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bFlag = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


        ' After a successful delete the object is reset to a blank NEW1 job, so a later save would
        ' insert.
        ClearData()
        Return bFlag
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads every column of one WMSMTProcess row into the fields through the service's conversion
    ''' helpers. LoadFromDB stores the key afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String
        Dim bFlag As Boolean

        strSQL = "Select * From WMSMTProcess Where WMSProcessID = " & CStr(lKey)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When the row is missing, the function returns its default False, and LoadFromDB then
        ' clears the object.
        If rsTemp.EOF Then
            bFlag = False
            rsTemp.Close()
            Exit Function
        End If

        bFlag = True

        'lProcessType
        lProcessType = G_objService.SB_MyVal(rsTemp.Fields("ProcessType").Value)

        'strBomCode
        strBomCode = G_objService.SB_MyTrim(rsTemp.Fields("BomCode").Value)

        'strRemberCode
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)

        'strBomNameC
        strBomNameC = G_objService.SB_MyTrim(rsTemp.Fields("BomNameC").Value)

        'strBomNameE
        strBomNameE = G_objService.SB_MyTrim(rsTemp.Fields("BomNameE").Value)

        'lValidFlag
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)

        'strProcessNote
        strProcessNote = G_objService.SB_MyTrim(rsTemp.Fields("ProcessNote").Value)

        'dtMakingDate
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)

        'strMakingPersonNo
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)

        'strCargoNo
        strCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("CargoNo").Value)

        'lPackageID
        lPackageID = G_objService.SB_MyTrim(rsTemp.Fields("PackageID").Value)

        'cCargoQty
        cCargoQty = CDec(G_objService.SB_MyVal(rsTemp.Fields("CargoQty").Value))

        'strPackageNo
        strPackageNo = G_objService.SB_MyTrim(rsTemp.Fields("PackageNo").Value)

        'strCustomerNo
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)

        'strWareHouseNo
        strWareHouseNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)


        rsTemp.Close()
        LoadDataFromDB = bFlag
        Exit Function
L0:
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Writes every data column back to the row identified by the current lWMSProcessID. Strings
    ''' are escaped and quoted, numbers go through CStr, and the date is a quoted formatted string.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        'UPDATE SQL
        strSQL = "Update WMSMTProcess Set "
        'lProcessType
        strSQL = strSQL & "ProcessType=" & CStr(lProcessType) & ","
        'strBomCode
        strSQL = strSQL & "BomCode='" & G_objService.SB_FormatSQLString(strBomCode) & "',"
        'strRemberCode
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        'strBomNameC
        strSQL = strSQL & "BomNameC='" & G_objService.SB_FormatSQLString(strBomNameC) & "',"
        'strBomNameE
        strSQL = strSQL & "BomNameE='" & G_objService.SB_FormatSQLString(strBomNameE) & "',"
        'lValidFlag
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        'strProcessNote
        strSQL = strSQL & "ProcessNote='" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        'dtMakingDate
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        'strMakingPersonNo
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        'strCargoNo
        strSQL = strSQL & "CargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        'lPackageID
        strSQL = strSQL & "PackageID='" & G_objService.SB_FormatSQLString(lPackageID) & "',"
        'cCargoQty
        strSQL = strSQL & "CargoQty=" & CStr(cCargoQty) & ","
        'strPackageNo
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        'strCustomerNo
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        'strWareHouseNo
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"

        strSQL = strSQL & " Where WMSProcessID=" & CStr(lWMSProcessID)

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. WMSProcessID is left out so
    ''' the database generates it and DB_GetInsertID returns it.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        'INSERT SQL
        strSQL = "Insert Into WMSMTProcess ("
        strSQL = strSQL & "ProcessType,"
        strSQL = strSQL & "BomCode,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "BomNameC,"
        strSQL = strSQL & "BomNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ProcessNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "PackageID,"
        strSQL = strSQL & "CargoQty,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "WareHouseNo"
        strSQL = strSQL & ") Values("
        'lProcessType
        strSQL = strSQL & CStr(lProcessType) & ","
        'strBomCode
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBomCode) & "',"
        'strRemberCode
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        'strBomNameC
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBomNameC) & "',"
        'strBomNameE
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBomNameE) & "',"
        'lValidFlag
        strSQL = strSQL & CStr(lValidFlag) & ","
        'strProcessNote
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        'dtMakingDate
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        'strMakingPersonNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        'strCargoNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        'lPackageID
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(lPackageID) & "',"
        'cCargoQty
        strSQL = strSQL & CStr(cCargoQty) & ","
        'strPackageNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        'strCustomerNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        'strWareHouseNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    ''' <summary>
    ''' Resets every field to the values that a new job and a failed load share. ValidFlag and
    ''' CargoQty start at 1 rather than 0.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.NEW1

        lWMSProcessID = -1
        lProcessType = 0
        strBomCode = ""
        strRemberCode = ""
        strBomNameC = ""
        strBomNameE = ""
        lValidFlag = 1
        strProcessNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCargoNo = ""
        lPackageID = ""
        cCargoQty = 1
        strPackageNo = ""
        strCustomerNo = ""
        strWareHouseNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' 更新对象状态
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' An edit turns BOTH into CHANGE. NEW1 stays NEW1 so the job is still inserted, and CHANGE
        ' and STOP are left unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.NEW1
                '不变
            Case SysObjStatusConstants.CHANGE
                '不变
            Case SysObjStatusConstants.BOTH
                lObjStatus = SysObjStatusConstants.CHANGE
            Case SysObjStatusConstants.STOP
                '不变
        End Select
    End Sub

    ''' <summary>
    ''' The job key is matched against the BomID column of WMSInPreItem. This function has no error
    ''' handler of its own, so a failing query is handled by Delete's L1 handler.
    ''' </summary>
    Private Function SubCheckDelete(lMyBomID As Integer) As Boolean
        '检查生产记录中是否有此BOM

        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset

        strSQL = "Select BomID From WMSInPreItem Where BomID=" & lMyBomID
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Even one row that refers to this job blocks the delete and sets the message.
        If rsTemp.EOF = False Then
            rsTemp.Close()
            strErrorMsg = "此BOM已经有加工记录，不可删除！"
            Return False
        End If

        rsTemp.Close()
        Return True
    End Function

    Private Function SubCheckUnique(strMyBomCode As String, Optional strAttSQL As String = "") As Boolean
        Dim strSQL As String
        Dim rsTemp As ADODB.Recordset

        ' An empty code always counts as unique, so several jobs can share a blank BomCode.
        If strMyBomCode.Length = 0 Then Return True

        strSQL = "Select WMSProcessID From WMSMTProcess Where BomCode='" & G_objService.SB_FormatSQLString(strMyBomCode) & "'"
        If strAttSQL.Length > 0 Then
            ' SB_AddSQLString combines the extra condition with the query. The update case uses it
            ' to exclude the job's own row.
            strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        End If

        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row means the code is free. Any match, even the job's own row when no
        ' exclusion was passed, returns False.
        If rsTemp.EOF = True Then
            rsTemp.Close()
            Return True
        End If

        rsTemp.Close()
        Return False
    End Function
End Class
