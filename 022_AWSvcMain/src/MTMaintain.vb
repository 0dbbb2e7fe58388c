' Holds one maintenance record whose table and key, sub-key, name and sub-name column names are
' looked up through the service object for the current maintain type. A caller stores a connected
' service with SetService and sets MaintainType, then either loads a row by number with LoadFromDB
' or fills the properties and calls SaveToDB. Property setters move the object from
' statusUnchanged to statusChanged, and SaveToDB uses that status to choose an insert
' (statusNone), an update (statusChanged) or no statement at all (statusUnchanged). Failures do
' not raise; they return False and leave text in ErrorMessage.
Imports ADODB
Imports System.Math
Imports CalvoBex.SysConst
Imports AWSysPrevlige.SysPrevlige
Imports Fennoza.AWSysScript
Imports CalvoBex.SysBaseCargo

Partial Public Class MTMaintain
    Inherits CalvoBex.SysBaseCargo

    'data flags
    Private lObjStatus As SysObjStatusConstants 'object status
    ''' <summary>
    ''' SaveToDB clears this before it starts, but LoadFromDB only appends to it, so text from
    ''' earlier calls can remain after a load.
    ''' </summary>
    Private strErrorMsg As String 'error message

    'data information
    Private lMTType As MaintainTypeConstants 'maintain type
    'Data Fields(DBName-English DBName-Chinese FieldName) (MT.MainNo-编号 MainNo)
    Private strMainNo As String 'maintain main no
    Private strSubNo As String 'maintain sub no
    Private strMainName As String 'maintain main name
    Private strSubName As String 'maintain sub name
    ''' <summary>
    ''' ClearData sets this to 1, so a new record is saved with ValidFlag=1 unless the caller
    ''' changes it.
    ''' </summary>
    Private lValidFlag As Integer  'maintain valid or not
    ''' <summary>
    ''' Also defaults to 1 in ClearData; both insert and update write it as a bare number.
    ''' </summary>
    Private lDeleteFlag As Integer 'maintain deleted or not
    Private strNote As String 'remark
    ''' <summary>
    ''' Written as a bare number, while FatherNo is written as quoted text, in both insert and
    ''' update.
    ''' </summary>
    Private lSubLevel As Integer
    Private strFatherNo As String

    Private strStandardCode As String 'in the process material maintain, this item means standard index
    ''' <summary>
    ''' Defaults to -1; it is stored in EqualToCount for attachments or DocumentType for document
    ''' types, and SetNewDefaultNo uses it as a filter for document types.
    ''' </summary>
    Private lAttachIndex As Integer 'Value that attached to each maintain

    'Related fields to Sections and Department
    Private strSectionNo As String
    ''' <summary>
    ''' SectionNo, DepartmentNo, MakingDate and MakingPersonNo are read on load and written by
    ''' GetUpdateSQL, but the insert statement does not include them.
    ''' </summary>
    Private strDepartmentNo As String

    ''' <summary>
    ''' Defaults to 1900-01-01, the same lower bound the MakingDate setter accepts.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String

    '==========================================================
    'Routine:   Sub New
    '==========================================================
    Public Sub New()
        ' Resets every field to its default and sets statusNone, so a fresh object is saved as an
        ' insert.
        ClearData()

        lObjStatus = SysObjStatusConstants.statusNone
    End Sub
    '==========================================================
    'Routine:  Set Value
    'Function: SetservObject
    'Parameter: Service Object
    'Return Value: success or failure
    '==========================================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' The service is stored only while it reports a live connection; on False any earlier
        ' stored service is left in place and is used by every later query.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc 'save service object
            SetService = True
        Else
            SetService = False
        End If

    End Function
    '==========================================================
    'Routine:   ObjStatus -- read/write
    '==========================================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' The setter assigns the status directly without ChangeObjStatus, so a caller can
            ' force SaveToDB into an insert (statusNone) or an update (statusChanged).
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            'if object status change, check status change 
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '==========================================================
    'Routine:   Error Message -- Read Only
    '==========================================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Setting the type does not change the status, but it picks the table and column names for
    ''' every statement, so it must be set before loading, saving or SetNewDefaultNo.
    ''' </summary>
    Public Property MaintainType() As MaintainTypeConstants
        Get
            MaintainType = lMTType
        End Get
        Set(ByVal Value As MaintainTypeConstants)
            lMTType = Value
        End Set
    End Property
    Public Property MainNo() As String
        Get
            ' Values loaded from the database are stored without case conversion, so the getter
            ' uppercases on every read.
            MainNo = UCase(strMainNo)
        End Get
        Set(ByVal Value As String)
            ' The stored value is uppercase, but it is compared with the raw input: storing "a01"
            ' over "A01" counts as a change and marks the object changed although the stored value
            ' stays "A01".
            If strMainNo <> Value Then
                strMainNo = UCase(Value)
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubNo() As String
        Get
            ' Same uppercase rule as MainNo, and the insert statement uppercases the sub number
            ' again.
            SubNo = UCase(strSubNo)
        End Get
        Set(ByVal Value As String)
            If strSubNo <> Value Then
                strSubNo = UCase(Value)
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' This and the setters below call ChangeObjStatus only when the new value differs from the
    ''' stored one.
    ''' </summary>
    Public Property MainName() As String
        Get
            MainName = strMainName
        End Get
        Set(ByVal Value As String)
            If strMainName <> Value Then
                strMainName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubName() As String
        Get
            SubName = strSubName
        End Get
        Set(ByVal Value As String)
            If strSubName <> Value Then
                strSubName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AttachIndex() As Integer
        Get
            AttachIndex = lAttachIndex
        End Get
        Set(ByVal Value As Integer)
            If lAttachIndex <> Value Then
                lAttachIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StandarCode() As String
        Get
            StandarCode = strStandardCode
        End Get
        Set(ByVal Value As String)
            If strStandardCode <> Value Then
                strStandardCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Dates with a year before 1900 are dropped silently: assigning Date.MinValue
                ' (year 1) leaves both the date and the status as they were.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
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

    ''' <summary>
    ''' Reads one row into the fields; an empty key falls back to the current MainNo, and if both
    ''' are empty it returns False without touching the data or the message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo errHandle

        'get key
        If strKey = "" Then
            strKey = strMainNo
        End If
        If strKey = "" Then
            Return False
        End If

        Dim bReturn As Boolean
        bReturn = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields itself and returns False when no row matches or a
            ' read fails, and this branch then clears the data.
            If LoadDataFromDB(strKey) Then
                'set key
                strMainNo = strKey
                bReturn = True
            Else
                'error exit
                GoTo errHandle
            End If
        Else
            'error exit
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If

        'change object status
        lObjStatus = SysObjStatusConstants.statusUnchanged

        ' The status becomes statusUnchanged before returning, so saving right after a load runs
        ' no SQL.
        LoadFromDB = bReturn
        Exit Function
' ClearData sets statusNone here, so after a failed load a SaveToDB would try to insert rather
' than update.
errHandle:
        'set default value
        ClearData()

        'append error message
        strErrorMsg &= ErrorToString()

        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Chooses the statement from the object status and runs it; statusDeleted or any other unknown
    ''' status returns False with a message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim bReturn As Boolean
        strSQL = ""
        strErrorMsg = ""
        On Error GoTo errHandle
        'check db connection
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.statusNone
                    If strMainNo.Length = 0 Then
                        ' An empty number gets the next index from the table's number column with
                        ' no filter, unlike SetNewDefaultNo, which filters document types by
                        ' DocumentType.
                        strMainNo = G_objService.SB_GetNextIndex( _
                        G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName), G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo), _
                        "", "001")
                    End If
                    ' An empty class number is taken from the service's ParaClassNo parameter
                    ' before the insert statement is built.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(PrevligeConstants.ParaClassNo)
                    'check key unique first
                    If CheckKeyExist(strMainNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If

                    'generate insert strSQL
                    strSQL = GetInsertSQL()
                Case SysObjStatusConstants.statusChanged
                    'generate update strSQL
                    strSQL = GetUpdateSQL()
                Case SysObjStatusConstants.statusUnchanged
                    ' Nothing has changed, so True is returned without touching the database.
                    bReturn = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo errHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errHandle
        End If


        'if there are changes, update DB
        If strSQL <> "" Then
            ' On failure the status is not changed, so calling again rebuilds and reruns the same
            ' statement; on success statusUnchanged makes the next save a no-op that returns True.
            If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo errHandle
            bReturn = True
            lObjStatus = SysObjStatusConstants.statusUnchanged
        End If

        SaveToDB = bReturn
        Exit Function
errHandle:
        ' Errors from the called helpers also arrive here, including a failed query in
        ' CheckKeyExist, which has no handler of its own; any run-time error text is appended to
        ' the message.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Selects all columns of the row whose number column equals the key, passing the key through
    ''' SB_FormatSQLString, and copies text fields through SB_MyTrim and numbers through SB_MyVal
    ''' and CInt.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo errHandle
        Dim bReturn As Boolean
        Dim rsTemp As Recordset
        Dim strSQL As String

        'generate query strSQL
        strSQL = "Select * From " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName) & _
            " Where " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo) & "= '" & G_objService.SB_FormatSQLString(strKey) & "'"

        'query from DB
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsTemp.EOF Then
            bReturn = False
            ' The message names the maintain type through DB_ConstConvert, followed by the key.
            strErrorMsg = "在数据维护" & G_objService.DB_ConstConvert(False, 6, lMTType) & strKey & "不存在!"
            rsTemp.Close()
            ' The result was never assigned, so leaving here returns False.
            Exit Function
        End If

        bReturn = True

        'get main data
        strMainNo = G_objService.SB_MyTrim(rsTemp.Fields(G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo)).Value)
        strSubNo = G_objService.SB_MyTrim(rsTemp.Fields(G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubNo)).Value)
        strMainName = G_objService.SB_MyTrim(rsTemp.Fields(G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainName)).Value)
        strSubName = G_objService.SB_MyTrim(rsTemp.Fields(G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubName)).Value)
        ' For maintainTechInfoSub the Note column is not read, and strNote keeps whatever it held
        ' before the load.
        If lMTType <> MaintainTypeConstants.maintainTechInfoSub Then
            strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        End If
        ' AttachIndex is read only for attachments and document types, from the column Update writes.
        Select Case lMTType
            Case MaintainTypeConstants.maintainAttach
                lAttachIndex = CInt(G_objService.SB_MyVal(rsTemp.Fields("EqualToCount").Value))
            Case MaintainTypeConstants.maintainDocumentType
                lAttachIndex = CInt(G_objService.SB_MyVal(rsTemp.Fields("DocumentType").Value))
        End Select
        ' The columns below are read by fixed names for every maintain type, unlike the number and
        ' name columns, which come from the lookup.
        lSubLevel = CInt(G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value))
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        lValidFlag = CInt(G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value))

        strStandardCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)


        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)

        ' The date goes through DB_MyDate, not SB_MyTrim, before it is stored.
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)

        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)

        rsTemp.Close()
        Return bReturn
errHandle:
        LoadDataFromDB = False
        strErrorMsg = "数据装载错误:" & ErrorToString()
        ' The recordset is closed only when it was created and is still open, because the error
        ' can occur before or after the query.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ObjectStateEnum.adStateOpen Then rsTemp.Close()
    End Function

    ''' <summary>
    ''' Builds an update that sets every data column and finds the row by the current MainNo in the
    ''' WHERE clause; the number itself is never changed by an update.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        Dim strField As String

        strSQL = "Update " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName) & " Set "
        strSQL = strSQL & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainName) & "='" & G_objService.SB_FormatSQLString(strMainName) & "',"

        strField = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubNo)
        ' The lookup can return "" or "''" when the type has no such column, and in both cases the
        ' column is left out of the statement.
        If strField <> "''" And strField <> "" Then
            strSQL = strSQL & strField & "='" & G_objService.SB_FormatSQLString(strSubNo) & "',"
        End If

        Select Case lMTType
            Case MaintainTypeConstants.maintainAttach
                ' An attachment with AttachIndex 3 adds "EqualToCount=3,"; other types, apart from
                ' document types, write no attach column.
                strSQL = strSQL & "EqualToCount=" & lAttachIndex & ","
            Case MaintainTypeConstants.maintainDocumentType
                strSQL = strSQL & "DocumentType=" & lAttachIndex & ","
        End Select
        strField = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubName)
        If strField <> "''" And strField <> "" Then
            strSQL = strSQL & strField & "='" & G_objService.SB_FormatSQLString(strSubName) & "',"
        End If
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"

        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandardCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        ' The date is written as text in this fixed layout, so the default gives '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        ' DeleteFlag comes last, without a trailing comma, so the WHERE clause can follow it
        ' directly.
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag
        strSQL = strSQL & " Where " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo) & "='" & G_objService.SB_FormatSQLString(strMainNo) & "'"

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the column list and the value list side by side; strValues starts with ") Values(",
    ''' so joining them at the end closes the column list, giving for example Insert Into
    ''' T(No,Name,...,ValidFlag,DeleteFlag) Values('A01','Box',...,1,1).
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        Dim strValues As String
        Dim strField As String

        strSQL = "Insert Into " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName) & "("
        strValues = ") Values("

        strSQL = strSQL & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo) & ","
        ' Both the number and the sub number are uppercased again here, whatever case the fields
        ' hold.
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(UCase(strMainNo)) & "',"

        strSQL = strSQL & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainName) & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strMainName) & "',"

        strField = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubNo)
        ' The same "" and "''" test as in the update leaves out the sub number when the type has
        ' no such column, and it is applied to both lists.
        If strField <> "''" And strField <> "" Then
            strSQL = strSQL & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubNo) & ","
            strValues = strValues & "'" & G_objService.SB_FormatSQLString(UCase(strSubNo)) & "',"
        End If

        Select Case lMTType
            Case MaintainTypeConstants.maintainAttach
                strSQL = strSQL & "EqualToCount,"
                strValues = strValues & lAttachIndex & ","


            Case MaintainTypeConstants.maintainDocumentType
                strSQL = strSQL & "DocumentType,"
                strValues = strValues & lAttachIndex & ","


            Case MaintainTypeConstants.maintainGroup
                ' Both strings are passed on; anything added must keep the columns and values in
                ' the same order and end with a comma, because the sub name and fixed columns are
                ' appended right after.
                GetAttachUserGroup(strSQL, strValues)

        End Select

        strField = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubName)
        If strField <> "''" And strField <> "" Then
            strSQL = strSQL & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.SubName) & ","
            strValues = strValues & "'" & G_objService.SB_FormatSQLString(strSubName) & "',"
        End If
        ' These fixed columns must stay in the same order as the values on the next line: SubLevel
        ' unquoted, then four quoted texts.
        strSQL = strSQL & "SubLevel,FatherNo,Note,StandarCode,ClassNo,"
        strValues = strValues & lSubLevel & ",'" & G_objService.SB_FormatSQLString(strFatherNo) & "','" & _
            G_objService.SB_FormatSQLString(strNote) & "','" & G_objService.SB_FormatSQLString(strStandardCode) & "','" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        ' ValidFlag and DeleteFlag come last without commas, so the values can close with ")".
        strSQL = strSQL & "ValidFlag,DeleteFlag"
        strValues = strValues & lValidFlag & "," & lDeleteFlag

        strSQL = strSQL & strValues & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Sets statusNone along with the defaults, so any object cleared here is treated as new by
    ''' SaveToDB.
    ''' </summary>
    Private Sub ClearData()

        lObjStatus = SysObjStatusConstants.statusNone

        strMainNo = ""
        strSubNo = ""
        strMainName = ""
        strSubName = ""
        ' The value -1 marks the attach index as not yet set.
        lAttachIndex = -1
        lValidFlag = 1
        lDeleteFlag = 1
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandardCode = ""
        strSectionNo = ""
        strDepartmentNo = ""

        strMakingPersonNo = ""
        ' Matches the lower bound that the MakingDate setter accepts.
        dtMakingDate = CDate("1900-01-01")
        strClassNo = ""

    End Sub


    ''' <summary>
    ''' Gives the same result as ClearData, including statusNone.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only statusUnchanged moves to statusChanged; statusNone stays so that new objects are still
    ''' inserted, and statusDeleted is kept.
    ''' </summary>
    Public Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.statusNone
                'does not change status
            Case SysObjStatusConstants.statusChanged
                'does not change status
            Case SysObjStatusConstants.statusUnchanged
                lObjStatus = SysObjStatusConstants.statusChanged
            Case SysObjStatusConstants.statusDeleted
                'does not change status
        End Select

    End Sub

    ''' <summary>
    ''' Fills MainNo with the next index for the type; the status is not changed, so a new object
    ''' still saves as an insert.
    ''' </summary>
    Public Sub SetNewDefaultNo()
        Dim strFilter As String = ""
        Dim strField As String
        Dim strTemp As String = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName)
        strField = G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo)
        If lMTType = MaintainTypeConstants.maintainDocumentType Then
            ' Document types number separately for each DocumentType value, so the filter limits
            ' the search to rows with the current attach index.
            strFilter = " And DocumentType=" & lAttachIndex
        End If
        strMainNo = G_objService.SB_GetNextIndex(strTemp, strField, strFilter, "")
        If lMTType = MaintainTypeConstants.maintainDocumentType Then
            ' A returned "SH001" is moved to a per-type starting number: attach index 2 gives
            ' "SH100", 3 gives "SH200", 4 gives "SH300", and 1 or any other value keeps "SH001".
            If strMainNo = "SH001" Then
                Select Case lAttachIndex
                    Case 1

                    Case 2
                        strMainNo = "SH100"
                    Case 3
                        strMainNo = "SH200"
                    Case 4
                        strMainNo = "SH300"
                    Case Else

                End Select
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any row of the type's table already has the given number in its number
    ''' column; the key is passed through SB_FormatSQLString.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim bReturn As Boolean
        Dim rsTemp As Recordset
        Dim strSQL As String

        strSQL = "Select " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo) & " From " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainDBName) & _
            " Where " & G_objService.MT_GetMaintainFieldName(lMTType, MaintainFieldType.MainNo) & "= '" & G_objService.SB_FormatSQLString(strNo) & "'"
        'query from DB
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsTemp.EOF Then
            bReturn = False
        Else
            bReturn = True
        End If
        rsTemp.Close()

        CheckKeyExist = bReturn
    End Function

    Private Function GetLogString() As String
        Dim strReturn As String
        ' With MainNo "A01", an empty SubNo, name "Box", ValidFlag 1 and DeleteFlag 0, the result
        ' is "(Delete MT) -- ObjNo:A01,,Box| Type=" followed by the type's number and ",1,0|".
        strReturn = "(Delete MT) -- ObjNo:" & strMainNo & "," & strSubNo & "," & strMainName & "|"
        ' CStr of the enum gives its numeric value, not its name.
        strReturn = strReturn & " Type=" & Trim(CStr(lMTType)) & "," & Trim(CStr(lValidFlag)) & "," & _
            Trim(CStr(lDeleteFlag)) & "|"

        GetLogString = strReturn
    End Function

End Class
