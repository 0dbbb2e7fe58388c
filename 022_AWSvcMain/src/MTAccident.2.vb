' Holds one accident record from the MTAccident table in memory and moves it to and from the
' database through the shared G_objService connection. An object status field drives persistence.
' ClearData and a failed load set it to New. LoadFromDB sets it to Load. Any real change made
' through a property setter turns Load into Modify. SaveToDB then picks INSERT, UPDATE or nothing
' from that status. SetService must supply a connected service before any database method runs,
' and ErrorMessage gathers the text of each failure.
Option Strict Off
Option Explicit On

Imports ADODB

Public Class MTAccident
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence status read by SaveToDB and advanced by ChangeObjStatus, LoadFromDB, CopyFromDB,
    ''' Delete and ClearData. The ObjStatus property can also set it directly.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text. The failure paths append to it and nothing in the class clears it, so messages
    ''' from earlier calls remain in front of later ones.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Primary key used in every WHERE clause. It is blanked by ClearData, so an empty value means
    ''' no record is bound.
    ''' </summary>
    Dim strAccidentNo As String        '编号(C10 key,0)
    Dim strAcdNameC As String        '事故名称(C)
    Dim strAcdNameE As String        '事故名称(E)
    Dim strRemberCode As String        '助记符代码(C5)
    Dim lValidFlag As Integer        '生效标记(N2)
    Dim lDeleteFlag As Integer        '删除标记(N2)
    Dim strClassNo As String        '分类代码(C5)
    Dim lSubLevel As Integer        '明细级数(N1)
    Dim strStandarCode As String        '标准代码(C10)
    Dim strFatherNo As String        '上级编号(C10)
    Dim strNote As String        '备注(C100)
    Dim strMakingPersonNo As String        '制表人编号(C10)
    Dim dtMakingdate As Date        '制表日期(D)
    Dim strSectionNo As String '部门号码(C10)
    Dim strDepartmentNo As String '科室号码(C10)
    Dim cAcdSysPoint As Decimal        '事故分(N7,2)

    ''' <summary>
    ''' Starts as an empty New object, so a first SaveToDB runs an INSERT once AccidentNo has been
    ''' set.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the service only if it reports a live connection. On False, any service stored earlier
    ''' stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writes only on a real change. Unlike the data properties, it never calls
            ' ChangeObjStatus, so callers can force a status such as Modify or New.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Property AccidentNo() As String
        Get
            Return strAccidentNo
        End Get
        Set(ByVal Value As String)
            strAccidentNo = Value
        End Set
    End Property
    Public Property AcdNameC() As String
        Get
            Return strAcdNameC
        End Get
        Set(ByVal Value As String)
            ' This compare-then-mark pattern repeats in each data setter below. Assigning an equal
            ' value leaves a Load object as Load, so no needless UPDATE is run.
            If strAcdNameC <> Value Then
                strAcdNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AcdNameE() As String
        Get
            Return strAcdNameE
        End Get
        Set(ByVal Value As String)
            If strAcdNameE <> Value Then
                strAcdNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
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
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String '科室号码
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String) '科室号码
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String '部门号码
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String) '部门号码
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Makingdate() As Date
        Get
            Return dtMakingdate
        End Get
        Set(ByVal Value As Date)
            If dtMakingdate <> Value Then
                dtMakingdate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AcdSysPoint() As Decimal
        Get
            Return cAcdSysPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdSysPoint <> Value Then
                cAcdSysPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Binds the object to the row whose key is strKey, or to the current AccidentNo when strKey is
    ''' empty. If both are empty, it exits returning False and leaves the object as it was. Any
    ''' failure after that clears the whole object. For example, loading "A01" when no row exists
    ''' leaves AccidentNo empty and the status New.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        '**********************************************************
        ' Abstract: 从数据库中获取数据
        ' Parameters: strKey: key数值
        ' Return: 是否成功
        '**********************************************************

        On Error GoTo L1

        '首先判断参数是否有效，如果无效，则使用自己的key数值
        If strKey = "" Then strKey = strAccidentNo

        If strKey = "" Then
            Exit Function
        End If


        LoadFromDB = False

        ' LoadDataFromDB fills every field except the key, so the key is copied here only after a
        ' row was found.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                strAccidentNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Setting Load only on success is what lets later setter changes become Modify.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad

        Exit Function

L1:
        ' A failed load wipes all fields and resets the status to New, so the object never keeps
        ' values from a previous record.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns a stored record into a template for a new one. The fields are loaded, but the status
    ''' is New, so the next SaveToDB runs an INSERT. The caller must change AccidentNo first, or the
    ''' insert uses the same key as the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '**********************************************************
        ' Abstract: 从数据库中获取数据
        ' Parameters: strKey: key数值
        ' Return: 是否成功
        '**********************************************************

        Dim bCopyFromDB As Boolean
        '首先判断参数是否有效，如果无效，则使用自己的key数值
        If strKey = "" Then strKey = strAccidentNo

        If strKey = "" Then
            CopyFromDB = False
            Exit Function
        End If

        '首先判断StrKey是否相同
        If strKey = strAccidentNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' On failure, LoadFromDB has already cleared the object and recorded the error.
        bCopyFromDB = LoadFromDB(strKey)

        If bCopyFromDB Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Chooses the statement from the status. New runs an INSERT, Modify runs an UPDATE, and Load
    ''' succeeds without any SQL. Delete or any other status fails. After a successful write the
    ''' status returns to Load, so calling it again runs no more statements.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '**********************************************************
        ' Abstract: 保存当前对象的数据到数据库
        ' Parameters:
        ' Return: 是否成功
        '**********************************************************

        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()

                    ' An INSERT needs a key. With AccidentNo empty, no statement runs and the New
                    ' branch fails.
                    If strAccidentNo.Length > 0 AndAlso G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing changed since the load or the last save, so this counts as success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

' Unlike LoadFromDB, a failed save keeps all field values and the status, so the caller can
' correct them and retry.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Removes the row with key strKey, or with the current AccidentNo when strKey is empty. If
    ''' both are empty, it fails with a message before touching the database. On success, the object
    ''' is cleared and left New with an empty key, whichever key was passed.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        '**********************************************************
        ' Abstract: 根据编号删除一个指定事故
        ' Parameters:
        '       strKey:事故编号
        ' Return: True:成功,False:失败
        '**********************************************************

        On Error GoTo L1

        ' Length is read directly, so strKey is expected to be a string, not Nothing. The Optional
        ' default is an empty string.
        If strKey.Length = 0 Then strKey = strAccidentNo

        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Deletes by key alone. It does not check the DeleteFlag column.
            strSQL = "Delete From MTAccident Where AccidentNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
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

        '成功删除后处理
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key into every field except AccidentNo, which the caller sets. Returns
    ''' False when no row matches. The SB_MyTrim, SB_MyVal and DB_MyDate helpers convert each column
    ''' value before it is stored.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        '**********************************************************
        ' Abstract: 从数据库中获取数据
        ' Parameters: strKey: key数值
        ' Return: 是否成功
        '**********************************************************

        On Error GoTo L0

        Dim rsTemp As Recordset = G_objService.DB_ExecSelectSQL("Select * From MTAccident Where AccidentNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        With rsTemp
            ' EOF right after the query means no row has this key. The recordset is closed before
            ' returning False.
            If rsTemp.EOF Then
                LoadDataFromDB = False
                rsTemp.Close()
                Exit Function
            End If

            LoadDataFromDB = True
            strAcdNameC = G_objService.SB_MyTrim(rsTemp.Fields("AcdNameC").Value)
            strAcdNameE = G_objService.SB_MyTrim(rsTemp.Fields("AcdNameE").Value)
            strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
            lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
            lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
            strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
            lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
            strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
            strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
            strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
            dtMakingdate = G_objService.DB_MyDate(rsTemp.Fields("Makingdate").Value)
            strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
            ' Converted through SB_MyVal like the integer columns, then assigned to a Decimal
            ' field.
            cAcdSysPoint = G_objService.SB_MyVal(rsTemp.Fields("AcdSysPoint").Value)

        End With
        rsTemp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The error can come from the query itself, before rsTemp is assigned, so it is closed
        ' only if it exists and is still open.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()

    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every non-key column from the current fields and matches the
    ''' row by AccidentNo. Text values are passed through SB_FormatSQLString and wrapped in quotes.
    ''' Numbers are joined in unquoted, so AcdSysPoint 12.5 gives AcdSysPoint=12.5.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTAccident Set "
        strSQL = strSQL & "AcdNameC='" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSQL = strSQL & "AcdNameE='" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as text to the second, in the same yyyy-MM-dd HH:mm:ss form that
        ' GetInsertSQL uses.
        strSQL = strSQL & "Makingdate='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AcdSysPoint=" & cAcdSysPoint & ""

        strSQL = strSQL & " Where AccidentNo='" & G_objService.SB_FormatSQLString(strAccidentNo) & "'"
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT of all 16 columns. Each column name must stay in the same position as its
    ''' value below; DepartmentNo comes before SectionNo in both lists.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTAccident ("
        strSQL = strSQL & "AccidentNo,"
        strSQL = strSQL & "AcdNameC,"
        strSQL = strSQL & "AcdNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "Makingdate,"
        strSQL = strSQL & "AcdSysPoint"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccidentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAcdNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' The integer flags and SubLevel are written unquoted, in the same position as their
        ' column names above.
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The date gets quotes, like the text columns. The Decimal on the next line is written
        ' without quotes.
        strSQL = strSQL & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cAcdSysPoint & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an empty New record, including the key. It does not touch strErrorMsg.
    ''' The bCopy parameter is not read. The constructor, a failed LoadFromDB and a successful
    ''' Delete all end here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '**********************************************************
        ' Abstract: 清除对象数据
        ' Parameters:
        ' Return:
        '**********************************************************

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        strAccidentNo = ""      '编号(C10 key,0)
        strAcdNameC = ""      '事故名称(C)
        strAcdNameE = ""      '事故名称(E)
        strRemberCode = ""      '助记符代码(C5)
        lValidFlag = 0        '生效标记(N2)
        lDeleteFlag = 0        '删除标记(N2)
        strClassNo = ""      '分类代码(C5)
        lSubLevel = 0        '明细级数(N1)
        strStandarCode = ""      '标准代码(C10)
        strFatherNo = ""      '上级编号(C10)
        strNote = ""    '备注(C100)
        strSectionNo = "" '部门号码
        strDepartmentNo = "" '科室号码
        strMakingPersonNo = ""      '制表人编号(C10)
        ' With Option Strict Off, this text converts implicitly to a Date, giving the default
        ' making date used for new records.
        dtMakingdate = "1900-01-01"      '制表日期(D)
        cAcdSysPoint = 0        '事故分(N7,2)

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Load moves to Modify. New stays New, so an unsaved record that is edited is still
    ''' inserted, and Modify stays Modify. Delete is left unchanged here, which SaveToDB then
    ''' rejects as an invalid status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '**********************************************************
        ' Abstract: 根据当前状态修改对象状态
        ' Parameters:
        ' Return:
        '**********************************************************

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDelete

        End Select

    End Sub

End Class
