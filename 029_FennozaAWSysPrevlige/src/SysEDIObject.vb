' Keeps one row of the SysEDIObject table in private fields and can load, insert, update, copy and
' delete that row. It can also add field rows to SysEDIObjField. Property setters that really
' change a value call ChangeObjStatus, which moves a Loaded object to Changed. SaveToDB uses that
' status to choose an INSERT (New), an UPDATE (Changed) or no SQL at all (Loaded). LoadFromDB
' reads the row through LoadDataFromDB, and ClearData resets every field to New with ID -1.
' SetService must store a connected server first, because every database method here goes through
' G_objService.
Imports ADODB

Public Class SysEDIObject
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice. It is New after construction, ClearData, Delete or a copy. It is
    ''' Loaded after a successful load or save. It is Changed once a setter edits a Loaded object.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append ErrorToString to this text rather than replacing it, and nothing in
    ''' this class resets it. Messages from earlier failures therefore stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    '对象-输入处理
    Private lEDIObjectID As Integer     '剪切对象编号
    Private lEDIRuleIdx As Integer      '剪切规则
    Private strEDIDesc As String        '剪切描述
    Private lEDIType As Integer         '剪切类别
    Private strObjectNo As String       '对象编号
    Private lRowStart As Integer        '开始行
    Private strMakingPersonNo As String '制订人员
    Private dtMakingDate As Date        '制订时间
    Private lExcelType As Integer       '文件格式
    Private lValidFlag As Integer       '有效标志
    Private strObjectName As String     '对象名称
    Private strObjectClass As String    '所属类名
    Private strSaveBefScript As String  '保存之前处理
    Private strSaveAftScript As String  '保存后处理
    Private lSheetIdx As Integer '工作页次序
    Private strAllOverScript As String
    Private strPreviewScript As String
    Private strCreateObjScript As String


    ''' <summary>
    ''' Starts every instance in the New state with ID -1 and empty fields, so the first SaveToDB
    ''' will insert.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when it reports a live connection. On False the previously assigned
    ''' service, if any, stays in use.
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
    ''' The setter writes the status directly without going through ChangeObjStatus. A caller can
    ''' therefore force a state, for example Changed, so that SaveToDB issues an UPDATE.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lNewValue As CalvoBex.SysConst.SysObjStatusConstants)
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
    ''' Unlike the other setters, this one does not mark the object changed. On a New object the
    ''' value is overwritten by the key the insert returns.
    ''' </summary>
    Public Property EDIObjectID() As Integer
        Get
            EDIObjectID = lEDIObjectID
        End Get
        Set(ByVal lNewValue As Integer)
            lEDIObjectID = lNewValue
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones below share one pattern: they compare first and call
    ''' ChangeObjStatus only on a real difference. Assigning the same value again leaves a Loaded
    ''' object Loaded and avoids a needless UPDATE.
    ''' </summary>
    Public Property EDIRuleIdx() As Integer
        Get
            EDIRuleIdx = lEDIRuleIdx
        End Get
        Set(ByVal strIdx As Integer)
            If lEDIRuleIdx <> strIdx Then
                lEDIRuleIdx = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIDesc() As String
        Get
            EDIDesc = strEDIDesc
        End Get
        Set(ByVal strIdx As String)
            If strEDIDesc <> strIdx Then
                strEDIDesc = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIType() As Integer
        Get
            EDIType = lEDIType
        End Get
        Set(ByVal strIdx As Integer)
            If lEDIType <> strIdx Then
                lEDIType = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal strIdx As String)
            If strObjectNo <> strIdx Then
                strObjectNo = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RowStart() As Integer
        Get
            RowStart = lRowStart
        End Get
        Set(ByVal strIdx As Integer)
            If lRowStart <> strIdx Then
                lRowStart = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strIdx As String)
            If strMakingPersonNo <> strIdx Then
                strMakingPersonNo = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The date comparison follows the same pattern. ClearData's default of 1900-01-01 counts as a
    ''' real value here, so assigning any other date marks a loaded object Changed.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal strIdx As Date)
            If dtMakingDate <> strIdx Then
                dtMakingDate = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExcelType() As Integer
        Get
            ExcelType = lExcelType
        End Get
        Set(ByVal strIdx As Integer)
            If lExcelType <> strIdx Then
                lExcelType = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal strIdx As Integer)
            If lValidFlag <> strIdx Then
                lValidFlag = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectName() As String
        Get
            ObjectName = strObjectName
        End Get
        Set(ByVal strIdx As String)
            If strObjectName <> strIdx Then
                strObjectName = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectClass() As String
        Get
            ObjectClass = strObjectClass
        End Get
        Set(ByVal strIdx As String)
            If strObjectClass <> strIdx Then
                strObjectClass = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaveBefScript() As String
        Get
            SaveBefScript = strSaveBefScript
        End Get
        Set(ByVal strIdx As String)
            If strSaveBefScript <> strIdx Then
                strSaveBefScript = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaveAftScript() As String
        Get
            SaveAftScript = strSaveAftScript
        End Get
        Set(ByVal strIdx As String)
            If strSaveAftScript <> strIdx Then
                strSaveAftScript = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SheetIdx() As Integer
        Get
            SheetIdx = lSheetIdx
        End Get
        Set(ByVal strIdx As Integer)
            If lSheetIdx <> strIdx Then
                lSheetIdx = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllOverScript() As String
        Get
            AllOverScript = strAllOverScript
        End Get
        Set(ByVal strIdx As String)
            If strAllOverScript <> strIdx Then
                strAllOverScript = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreviewScript() As String
        Get
            PreviewScript = strPreviewScript
        End Get
        Set(ByVal strIdx As String)
            If strPreviewScript <> strIdx Then
                strPreviewScript = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreateObjScript() As String
        Get
            CreateObjScript = strCreateObjScript
        End Get
        Set(ByVal strIdx As String)
            If strCreateObjScript <> strIdx Then
                strCreateObjScript = strIdx
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative key falls back to the current ID. If that is negative too, as on a fresh object
    ''' with ID -1, the function returns False at once. In that case no error text is set and the
    ''' fields are not cleared.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lEDIObjectID
        End If
        If lKey < 0 Then Exit Function
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' A missing row or a read error jumps to L1. That clears the object back to New with
            ' ID -1, so no half-loaded data is left behind.
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            lEDIObjectID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes Loaded only on the success path. Every failure leaves the status New
        ' through ClearData.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded
        Exit Function

L1:
        ' Wiping here means a failed load also discards any unsaved edits the object held before
        ' the call.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' The result is a New object that still carries the source row's values. The next SaveToDB
    ''' therefore inserts a duplicate row under a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lEDIObjectID
        End If
        ' With the same key already loaded, the ID is cleared to -1 and the status flips to New.
        ' A different key is loaded first, and its ID is then cleared to -1 too.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lEDIObjectID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded Then
            '原对象已装入数据库，不用再重装，只需要修改编号
            lEDIObjectID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lEDIObjectID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew

            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Example: LoadFromDB(5), then EDIDesc is set to a new text, which makes the status Changed.
    ''' SaveToDB runs the UPDATE for ID 5 and returns to Loaded. Calling it again with no edits
    ''' returns True without touching the database. Any status other than New, Changed or Loaded,
    ''' such as Deleted, is reported as an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        ' Prepare My own error handler
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned key is written to lEDIObjectID before it is checked. After a
                    ' failed insert the field holds that non-positive value while the status stays
                    ' New.
                    lEDIObjectID = G_objService.DB_GetInsertID(strSQL, False)
                    If lEDIObjectID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusChanged
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets the current lEDIObjectID. The object must have been
                    ' loaded, or had its ID set, for the change to reach the right row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The key is resolved the same way as in LoadFromDB. Unlike there, a missing key sets an error
    ''' message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lEDIObjectID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key goes straight into the SQL text, and a key with no matching row is treated
            ' the same as one that existed.
            strSQL = "Delete From SysEDIObject Where EDIObjectID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew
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

        ' Runs after any successful delete, even one that used a key other than this object's ID.
        ' This object is cleared to New with ID -1, so a later SaveToDB would insert its (empty)
        ' data.
        ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns False with no error text when no row matches. It returns True once a row is found,
    ''' then copies each column through the service's conversion helpers into the matching field.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRec As Recordset
        Dim strSQL As String

        ' Prepare My own error handler
        On Error GoTo L0


        strSQL = "Select * From SysEDIObject"
        strSQL = strSQL & " Where EDIObjectID = " & lKey

        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRec.EOF Then
            objRec.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' The result is set before the copying starts. If a field conversion then raises, the
        ' handler at L0 turns the result back to False.
        LoadDataFromDB = True

        ' The stored key overwrites the current ID here. LoadFromDB sets it again from lKey
        ' afterwards.
        lEDIObjectID = G_objService.SB_MyVal(objRec.Fields("EDIObjectID").Value)
        lEDIRuleIdx = G_objService.SB_MyVal(objRec.Fields("EDIRuleIdx").Value)
        strEDIDesc = G_objService.SB_MyTrim(objRec.Fields("EDIDesc").Value)
        lEDIType = G_objService.SB_MyVal(objRec.Fields("EDIType").Value)
        strObjectNo = G_objService.SB_MyTrim(objRec.Fields("ObjectNo").Value)
        lRowStart = G_objService.SB_MyVal(objRec.Fields("RowStart").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        lExcelType = G_objService.SB_MyVal(objRec.Fields("ExcelType").Value)
        lValidFlag = G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)
        strObjectName = G_objService.SB_MyTrim(objRec.Fields("ObjectName").Value)
        strObjectClass = G_objService.SB_MyTrim(objRec.Fields("ObjectClass").Value)
        strSaveBefScript = G_objService.SB_MyTrim(objRec.Fields("SaveBefScript").Value)
        strSaveAftScript = G_objService.SB_MyTrim(objRec.Fields("SaveAftScript").Value)
        lSheetIdx = G_objService.SB_MyVal(objRec.Fields("SheetIdx").Value)
        strAllOverScript = G_objService.SB_MyTrim(objRec.Fields("AllOverScript").Value)
        strPreviewScript = G_objService.SB_MyTrim(objRec.Fields("PreviewScript").Value)
        strCreateObjScript = G_objService.SB_MyTrim(objRec.Fields("CreateObjScript").Value)
        objRec.Close()
        Exit Function
L0:
        ' The error may come before the recordset is assigned or after it is closed. It is closed
        ' only when it exists and is still open, so the handler itself does not raise.
        If Not objRec Is Nothing AndAlso objRec.State <> ObjectStateEnum.adStateClosed Then objRec.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Writes every column except the key. Text values go through SB_FormatSQLString inside single
    ''' quotes, and numbers are written bare. Example: EDIRuleIdx 3 and EDIDesc "Orders" produce
    ''' "EDIRuleIdx=3,EDIDesc='Orders',".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysEDIObject Set "
        strSQL = strSQL & "EDIRuleIdx=" & lEDIRuleIdx & ","
        strSQL = strSQL & "EDIDesc='" & G_objService.SB_FormatSQLString(strEDIDesc) & "',"
        strSQL = strSQL & "EDIType=" & lEDIType & ","
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "RowStart=" & lRowStart & ","
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as text in yyyy-MM-dd HH:mm:ss form. For example, ClearData's
        ' default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExcelType=" & lExcelType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & "ObjectClass='" & G_objService.SB_FormatSQLString(strObjectClass) & "',"
        strSQL = strSQL & "SaveBefScript='" & G_objService.SB_FormatSQLString(strSaveBefScript) & "',"
        strSQL = strSQL & "SaveAftScript='" & G_objService.SB_FormatSQLString(strSaveAftScript) & "',"
        strSQL = strSQL & "SheetIdx=" & lSheetIdx & ","
        strSQL = strSQL & "AllOverScript='" & G_objService.SB_FormatSQLString(strAllOverScript) & "',"
        strSQL = strSQL & "PreviewScript='" & G_objService.SB_FormatSQLString(strPreviewScript) & "',"
        strSQL = strSQL & "CreateObjScript='" & G_objService.SB_FormatSQLString(strCreateObjScript) & "'"

        strSQL = strSQL & " Where EDIObjectID=" & lEDIObjectID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' EDIObjectID is left out so the database assigns it, and DB_GetInsertID returns it to
    ''' SaveToDB. The column list and the Values list each hold 17 entries and must stay in the same
    ''' order. Adding a column means editing both lists, and GetUpdateSQL and LoadDataFromDB as
    ''' well.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysEDIObject ("
        strSQL = strSQL & "EDIRuleIdx,"
        strSQL = strSQL & "EDIDesc,"
        strSQL = strSQL & "EDIType,"
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "RowStart,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ExcelType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ObjectName,"
        strSQL = strSQL & "ObjectClass,"
        strSQL = strSQL & "SaveBefScript,"
        strSQL = strSQL & "SaveAftScript,"
        strSQL = strSQL & "SheetIdx,"
        strSQL = strSQL & "AllOverScript,"
        strSQL = strSQL & "PreviewScript,"
        strSQL = strSQL & "CreateObjScript"

        strSQL = strSQL & ") Values("
        strSQL = strSQL & lEDIRuleIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDIDesc) & "',"
        strSQL = strSQL & lEDIType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & lRowStart & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lExcelType & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectClass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaveBefScript) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaveAftScript) & "',"
        strSQL = strSQL & lSheetIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllOverScript) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreviewScript) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCreateObjScript) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets the status to New, the ID to -1, numbers to 0, text to empty strings and the date to
    ''' 1900-01-01. The error text is kept. LoadFromDB's and Delete's handlers rely on this to leave
    ''' a consistent empty object.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew
        lEDIObjectID = -1
        lEDIRuleIdx = 0
        strEDIDesc = ""
        lEDIType = 0
        strObjectNo = ""
        lRowStart = 0
        strMakingPersonNo = ""
        ' The string literal is converted to a Date at midnight by implicit conversion.
        dtMakingDate = "1900-01-01"
        lExcelType = 0
        lValidFlag = 0
        strObjectName = ""
        strObjectClass = ""
        strSaveBefScript = ""
        strSaveAftScript = ""
        lSheetIdx = 0
        strAllOverScript = ""
        strPreviewScript = ""
        strCreateObjScript = ""
    End Sub

    Private Sub SetDefaultNew()
        '初始化新增状态之默认值
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. A New object stays New so that edits made before its first
    ''' save still lead to an INSERT. Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '处理状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.enuObjStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Creates and saves one SysEDIObjField row for the given EDI object ID, taken from the
    ''' parameter rather than lEDIObjectID. Its name and data type come from the SysDBField loaded
    ''' by lDBFieldIdx. If that field cannot be loaded, nothing is saved and the function returns
    ''' False.
    ''' </summary>
    Public Function MakeAddField(ByVal lMyEDIObjectID As Integer, ByVal lDBFieldIdx As Integer) As Boolean
        Dim pDBField As SysDBField
        Dim pEDIObjectField As SysEDIObjField

        pDBField = New SysDBField
        pDBField.SetService(G_objService)
        pEDIObjectField = New SysEDIObjField
        pEDIObjectField.SetService(G_objService)

        If pDBField.LoadFromDB(lDBFieldIdx) Then
            pEDIObjectField.EDIObjectID = lMyEDIObjectID
            pEDIObjectField.EDIFieldType = 0
            pEDIObjectField.EDIFieldNote = ""
            ' The next match column is the current number of field rows for this object. Example:
            ' with 3 rows already present, the new field gets MatchColIdx 3.
            pEDIObjectField.MatchColIdx = SubGetNextDefMatchColIdx(lMyEDIObjectID)
            pEDIObjectField.DataType = pDBField.DataType
            ' For data type 1 a lookup query is built from MT_GetMaintainFieldName calls on the
            ' field's MstTypeIndex: index 1 gives the selected column, 0 the table and 3 the
            ' compared column. The literal token @CELL@ stays inside the quotes of the condition.
            If pEDIObjectField.DataType = 1 Then
                pEDIObjectField.MTMatchSQL = "Select " & G_objService.MT_GetMaintainFieldName(pDBField.MstTypeIndex, 1) _
                                & " From " & G_objService.MT_GetMaintainFieldName(pDBField.MstTypeIndex, 0) _
                                & " Where " & G_objService.MT_GetMaintainFieldName(pDBField.MstTypeIndex, 3) & "='@CELL@'"
            End If
            pEDIObjectField.FieldCvtScript = ""
            pEDIObjectField.FieldDefValue = ""
            pEDIObjectField.MustFlag = 0
            ' The property name and the field name both take the database field's name.
            pEDIObjectField.ObjPropertyName = pDBField.FieldName
            pEDIObjectField.ValidFlag = 1
            pEDIObjectField.FieldName = pDBField.FieldName
            MakeAddField = pEDIObjectField.SaveToDB()
        End If
    End Function

    ''' <summary>
    ''' Counts the existing SysEDIObjField rows for the object and returns 0 when the query yields
    ''' no row.
    ''' </summary>
    Private Function SubGetNextDefMatchColIdx(ByVal lMyEDIObjectID As Integer) As Integer
        Dim objRst As Recordset
        SubGetNextDefMatchColIdx = 0
        objRst = G_objService.DB_ExecSelectSQL("Select Count(*) From SysEDIObjField Where EDIObjectID=" + CStr(lMyEDIObjectID), False)
        If objRst.EOF = False Then
            SubGetNextDefMatchColIdx = G_objService.SB_MyVal(objRst.Fields(0).Value)
        End If
        objRst.Close()
    End Function


End Class
