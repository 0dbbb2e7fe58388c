' Holds one row of the MyContact table in memory, with a property for each column, and moves it to
' and from the database through the server object in G_objService. An object status field drives
' persistence: the constructor and ClearData start it as syOSTNew, LoadFromDB sets syOSTNoChange,
' and any column setter that receives a different value moves syOSTNoChange to syOSTChanged.
' SaveToDB reads that status to choose between an INSERT built by GetInsertSQL, an UPDATE built by
' GetUpdateSQL, or no statement at all. Every database method reads G_objService, which SetService
' assigns only when the given server reports a live connection. Failures come back as a False
' return, with text available through ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' One instance mirrors at most one MyContact row at a time; lMyContactID ties it to that row, and
''' -1 means it has no row yet.
''' </summary>
Public Class MyContact
    ''' <summary>
    ''' Drives SaveToDB: syOSTNew inserts, syOSTChanged updates, syOSTNoChange writes nothing, and
    ''' any other value fails.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     '对象状态
    ''' <summary>
    ''' Set or appended to by the database methods when they fail; none of them clear it at the
    ''' start of a call, so text from an earlier failure can remain in front of a later one.
    ''' </summary>
    Private strErrorMsg As String       '错误消息

    ''' <summary>
    ''' Key of the row this object mirrors, or -1 when there is none; SaveToDB fills it from the
    ''' insert, and GetUpdateSQL and Delete use it to target the row.
    ''' </summary>
    Private lMyContactID As Int32 '客户编号
    Private lSaleBaseID As Int32 '销售基地
    Private strContactNo As String '联系人编号
    Private strContactNameC As String '联系人中文名
    Private strContactNameE As String '联系人英文名
    Private strRemberCode As String '记忆码
    Private lValidFlag As Int32 '正式标记
    Private lDeleteFlag As Int32 '删除标记
    Private strNote As String '备注
    Private lSubLevel As Int32 '下属层数
    Private lContactType As Int32 '联系人类型
    Private strFatherNo As String '上级联系人
    Private strObjectNo As String '相关客户

    Private strEMail As String 'Email
    Private strMobile As String '手机
    Private lSexType As Int32 '性别
    Private strCaller As String '称谓
    ''' <summary>
    ''' Reset to 1900-01-01 by ClearData, and written to SQL as text in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtBirthDay As Date '生日
    Private strICQ As String 'ICQ
    Private strHomePage As String '主页

    Private strCountryCode As String '国别地区
    Private strZoneCode As String '区号
    Private strFaxCode1 As String 'Fax1
    Private strFaxCode2 As String 'Fax2
    Private strHomeTel As String '家庭TEL
    Private strWorkTel1 As String '办公室TEL1
    Private strWorkTel1Branch As String '办公室TEL1分机
    Private strWorkTel2 As String '办公室TEL2
    Private strWorkTel2Branch As String '办公室TEL2分机
    Private strZipCode As String '邮编
    Private strAddress As String '地址
    Private strPosition As String '负责职位
    Private strDepartment As String '主管部门

    ''' <summary>
    ''' Starts every new object empty with syOSTNew status, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()        '初始化成员变量
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the server reports no connection, this returns False and leaves G_objService as it was;
    ''' on True, the given server becomes the one that all database methods of this class use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean        '设置服务器部件
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly and bypasses ChangeObjStatus, so a caller can force
    ''' any state, including syOSTEmpty, which SaveToDB rejects.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants '状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String       '错误消息
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the column setters, this one does not call ChangeObjStatus; a later SaveToDB on a
    ''' changed object sends its UPDATE to whatever key is held here.
    ''' </summary>
    Public Property MyContactID() As Int32 '客户编号
        Get
            MyContactID = lMyContactID
        End Get
        Set(ByVal Value As Int32)
            lMyContactID = Value
        End Set
    End Property

    Public Property SaleBaseID() As Int32 '销售基地
        Get
            SaleBaseID = lSaleBaseID
        End Get
        Set(ByVal Value As Int32)
            ' Every column setter follows this pattern: the comparison keeps an equal value from
            ' marking the object changed. Example: a freshly loaded object given SaleBaseID 3
            ' while it already holds 3 stays syOSTNoChange; given 4, it becomes syOSTChanged.
            If lSaleBaseID <> Value Then
                lSaleBaseID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNo() As String '联系人编号
        Get
            ContactNo = strContactNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning
            ' Nothing to an empty ContactNo counts as no change and the field keeps its empty
            ' string.
            If strContactNo <> Value Then
                strContactNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNameC() As String '联系人中文名
        Get
            ContactNameC = strContactNameC
        End Get
        Set(ByVal Value As String)
            If strContactNameC <> Value Then
                strContactNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNameE() As String '联系人英文名
        Get
            ContactNameE = strContactNameE
        End Get
        Set(ByVal Value As String)
            If strContactNameE <> Value Then
                strContactNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String '记忆码
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Int32 '正式标记
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Int32 '删除标记
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Int32)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String '备注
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

    Public Property SubLevel() As Int32 '下属层数
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Int32)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactType() As Int32 '联系人类型
        Get
            ContactType = lContactType
        End Get
        Set(ByVal Value As Int32)
            If lContactType <> Value Then
                lContactType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String '上级联系人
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

    Public Property ObjectNo() As String '相关客户
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            If strObjectNo <> Value Then
                strObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail() As String 'Email
        Get
            EMail = strEMail
        End Get
        Set(ByVal Value As String)
            If strEMail <> Value Then
                strEMail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mobile() As String '手机
        Get
            Mobile = strMobile
        End Get
        Set(ByVal Value As String)
            If strMobile <> Value Then
                strMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SexType() As Int32 '性别
        Get
            SexType = lSexType
        End Get
        Set(ByVal Value As Int32)
            If lSexType <> Value Then
                lSexType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Caller() As String '称谓
        Get
            Caller = strCaller
        End Get
        Set(ByVal Value As String)
            If strCaller <> Value Then
                strCaller = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BirthDay() As Date '生日
        Get
            BirthDay = dtBirthDay
        End Get
        Set(ByVal Value As Date)
            ' Date comparison includes the time part, so setting the same day with a different
            ' time marks the object changed.
            If dtBirthDay <> Value Then
                dtBirthDay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ICQ() As String 'ICQ
        Get
            ICQ = strICQ
        End Get
        Set(ByVal Value As String)
            If strICQ <> Value Then
                strICQ = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HomePage() As String '主页
        Get
            HomePage = strHomePage
        End Get
        Set(ByVal Value As String)
            If strHomePage <> Value Then
                strHomePage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CountryCode() As String '国别地区
        Get
            CountryCode = strCountryCode
        End Get
        Set(ByVal Value As String)
            If strCountryCode <> Value Then
                strCountryCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ZoneCode() As String '区号
        Get
            ZoneCode = strZoneCode
        End Get
        Set(ByVal Value As String)
            If strZoneCode <> Value Then
                strZoneCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FaxCode1() As String 'Fax1
        Get
            FaxCode1 = strFaxCode1
        End Get
        Set(ByVal Value As String)
            If strFaxCode1 <> Value Then
                strFaxCode1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FaxCode2() As String 'Fax2
        Get
            FaxCode2 = strFaxCode2
        End Get
        Set(ByVal Value As String)
            If strFaxCode2 <> Value Then
                strFaxCode2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HomeTel() As String '家庭TEL
        Get
            HomeTel = strHomeTel
        End Get
        Set(ByVal Value As String)
            If strHomeTel <> Value Then
                strHomeTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel1() As String '办公室TEL1
        Get
            WorkTel1 = strWorkTel1
        End Get
        Set(ByVal Value As String)
            If strWorkTel1 <> Value Then
                strWorkTel1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel1Branch() As String '办公室TEL1分机
        Get
            WorkTel1Branch = strWorkTel1Branch
        End Get
        Set(ByVal Value As String)
            If strWorkTel1Branch <> Value Then
                strWorkTel1Branch = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel2() As String '办公室TEL2
        Get
            WorkTel2 = strWorkTel2
        End Get
        Set(ByVal Value As String)
            If strWorkTel2 <> Value Then
                strWorkTel2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel2Branch() As String '办公室TEL2分机
        Get
            WorkTel2Branch = strWorkTel2Branch
        End Get
        Set(ByVal Value As String)
            If strWorkTel2Branch <> Value Then
                strWorkTel2Branch = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ZipCode() As String '邮编
        Get
            ZipCode = strZipCode
        End Get
        Set(ByVal Value As String)
            If strZipCode <> Value Then
                strZipCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String '地址
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Position() As String '负责职位
        Get
            Position = strPosition
        End Get
        Set(ByVal Value As String)
            If strPosition <> Value Then
                strPosition = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Department() As String '主管部门
        Get
            Department = strDepartment
        End Get
        Set(ByVal Value As String)
            If strDepartment <> Value Then
                strDepartment = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads the row with key lKey, or the current key when lKey is omitted or negative. With no
    ''' usable key it returns False without touching the data or ErrorMessage. On any other failure,
    ''' including a missing row, the object is cleared back to a new, empty one.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int64 = -1) As Boolean        '从数据库读出数据
        On Error GoTo L1
        ' Example: a new object holds -1, so LoadFromDB() with no argument stops at the next check
        ' and returns False.
        If lKey < 0 Then lKey = lMyContactID
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False
        ' Checked before any SQL runs; without a connection, the message is set and the object is
        ' cleared at L1.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields directly rather than through the setters, so the
            ' status is untouched until it is set below.
            If LoadDataFromDB(lKey) Then
                ' The Int64 key is narrowed to Int32 here; a key outside the Int32 range raises an
                ' overflow, which On Error routes to L1.
                lMyContactID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only reached on success; marks the fields as matching the database, so later setters can
        ' flag edits.
        lObjStatus = SysObjStatusConstants.syOSTNoChange
        Exit Function
L1:
        ' ClearData resets every field and sets the status to syOSTNew, so a failed load never
        ' leaves a half-filled object.
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of row lKey. After success, the fields hold that
    ''' row's values, the key is -1 and the status is syOSTNew, so the next SaveToDB inserts a new
    ''' row. Example: CopyFromDB(42) followed by SaveToDB stores a second row with row 42's values
    ''' and puts its new key in MyContactID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int64 = -1) As Boolean        '拷贝
        If lKey < 0 Then lKey = lMyContactID
        If lKey < 0 Then
            Return False
        End If

        ' Shortcut for when this object already holds the unchanged source record: there is no
        ' reload, and lMyContactID is cleared as in the other branch.
        If lKey = lMyContactID And lObjStatus = SysObjStatusConstants.syOSTNoChange Then
            lMyContactID = -1
            lObjStatus = SysObjStatusConstants.syOSTNew
            CopyFromDB = True
        Else
            ' A failed LoadFromDB has already cleared the object, so a False result here leaves it
            ' empty rather than holding the earlier data.
            If LoadFromDB(lKey) Then
                lMyContactID = -1
                lObjStatus = SysObjStatusConstants.syOSTNew
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Persists according to lObjStatus and on success leaves it syOSTNoChange, so a second call in
    ''' a row writes nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean        '保存到数据库
        On Error GoTo L1
        SaveToDB = False
        ' Without a connection, no SQL is built and the status stays as it was.
        If G_objService.DB_IsConnect Then

            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.syOSTNew
                    strSQL = GetInsertSQL()
                    ' MyContactID is not in the insert column list; the new key comes back from
                    ' DB_GetInsertID, and only a value above zero counts as success.
                    lMyContactID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMyContactID > 0 Then
                        lObjStatus = SysObjStatusConstants.syOSTNoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.syOSTChanged
                    strSQL = GetUpdateSQL()
                    ' Sends every column, not only the edited ones, so the stored row ends up
                    ' equal to this object.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.syOSTNoChange
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged object succeeds without sending any SQL.
                Case SysObjStatusConstants.syOSTNoChange
                    SaveToDB = True

                ' Reached for syOSTEmpty or any other status, which among the code here only the
                ' ObjStatus setter can produce.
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
        ' Appends the current runtime error text to any message set just before the jump.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes row lKey, or this object's own row when lKey is omitted or negative. Deleting a
    ''' different key leaves this object's fields and status unchanged.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int64 = -1) As Boolean        '从数据库删除
        On Error GoTo L1
        If lKey < 0 Then lKey = lMyContactID
        Dim strSQL As String
        ' Unlike LoadFromDB, a missing key sets ErrorMessage before returning False.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then

            ' Example: Delete(42) sends Delete From MyContact Where MyContactID= 42; the key is
            ' numeric, so it is not quoted.
            strSQL = "Delete From " & "MyContact" & " Where " & "MyContactID" & "= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status returns to syOSTNew because the row this object mirrored is gone;
                ' ClearData below then empties the fields as well.
                If lKey = lMyContactID Then lObjStatus = SysObjStatusConstants.syOSTNew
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
        ' Runs after a successful delete only when lKey named the row this object holds.
        If lKey = lMyContactID Then ClearData()
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads every column of one row into the fields, returning False when no row matches or an
    ''' error occurs. The recordset is closed on both the normal path and the error path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int64) As Boolean        '调入客户资料
        On Error GoTo L0
        Dim rs As Recordset
        ' The numeric key is concatenated unquoted into the SELECT.
        rs = G_objService.DB_ExecSelectSQL("Select * From MyContact Where MyContactID = " & lKey, False)
        ' No matching row gives False without error text; LoadFromDB then clears the object.
        If rs.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            ' Each column passes through SB_MyVal, SB_MyTrim or DB_MyDate, according to its type,
            ' before it lands in a field; the column names here must match those in GetInsertSQL
            ' and GetUpdateSQL.
            lSaleBaseID = G_objService.SB_MyVal(rs.Fields("SaleBaseID").Value)      '销售基地
            strContactNo = G_objService.SB_MyTrim(rs.Fields("ContactNo").Value)     '联系人编号
            strContactNameC = G_objService.SB_MyTrim(rs.Fields("ContactNameC").Value)       '联系人中文名
            strContactNameE = G_objService.SB_MyTrim(rs.Fields("ContactNameE").Value)       '联系人英文名
            strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)       '记忆码
            lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)        '正式标记
            lDeleteFlag = G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value)      '删除标记
            strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)       '备注
            lSubLevel = G_objService.SB_MyVal(rs.Fields("SubLevel").Value)      '下属层数
            lContactType = G_objService.SB_MyVal(rs.Fields("ContactType").Value)        '联系人类型
            strFatherNo = G_objService.SB_MyTrim(rs.Fields("FatherNo").Value)       '上级联系人
            strObjectNo = G_objService.SB_MyTrim(rs.Fields("ObjectNo").Value)       '相关客户
            strEMail = G_objService.SB_MyTrim(rs.Fields("EMail").Value)     'Email
            strMobile = G_objService.SB_MyTrim(rs.Fields("Mobile").Value)       '手机
            lSexType = G_objService.SB_MyVal(rs.Fields("SexType").Value)        '性别
            strCaller = G_objService.SB_MyTrim(rs.Fields("Caller").Value)       '称谓
            dtBirthDay = G_objService.DB_MyDate(rs.Fields("BirthDay").Value)        '生日
            strICQ = G_objService.SB_MyTrim(rs.Fields("ICQ").Value)     'ICQ
            strHomePage = G_objService.SB_MyTrim(rs.Fields("HomePage").Value)       '主页
            strCountryCode = G_objService.SB_MyTrim(rs.Fields("CountryCode").Value)     '国别地区
            strZoneCode = G_objService.SB_MyTrim(rs.Fields("ZoneCode").Value)       '区号
            strFaxCode1 = G_objService.SB_MyTrim(rs.Fields("FaxCode1").Value)       'Fax1
            strFaxCode2 = G_objService.SB_MyTrim(rs.Fields("FaxCode2").Value)       'Fax2
            strHomeTel = G_objService.SB_MyTrim(rs.Fields("HomeTel").Value)     '家庭TEL
            strWorkTel1 = G_objService.SB_MyTrim(rs.Fields("WorkTel1").Value)       '办公室TEL1
            strWorkTel1Branch = G_objService.SB_MyTrim(rs.Fields("WorkTel1Branch").Value)       '办公室TEL1分机
            strWorkTel2 = G_objService.SB_MyTrim(rs.Fields("WorkTel2").Value)       '办公室TEL2
            strWorkTel2Branch = G_objService.SB_MyTrim(rs.Fields("WorkTel2Branch").Value)       '办公室TEL2分机
            strZipCode = G_objService.SB_MyTrim(rs.Fields("ZipCode").Value)     '邮编
            strAddress = G_objService.SB_MyTrim(rs.Fields("Address").Value)     '地址
            strPosition = G_objService.SB_MyTrim(rs.Fields("Position").Value)       '负责职位
            strDepartment = G_objService.SB_MyTrim(rs.Fields("Department").Value)       '主管部门

        End If
        rs.Close()
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' Resume Next keeps a failure while closing from raising a second error inside the
        ' handler; rs is Nothing if the SELECT itself failed.
        On Error Resume Next
        If Not rs Is Nothing Then rs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets all 32 data columns from the fields and targets the row held in
    ''' lMyContactID. Numbers go in bare, strings pass through SB_FormatSQLString inside single
    ''' quotes, and the date is formatted as text. Example: SaleBaseID 3 becomes SaleBaseID=3
    ''' followed by a comma.
    ''' </summary>
    Private Function GetUpdateSQL() As String       '制作更新命令
        Dim strSQL As String
        strSQL = "Update " & "MyContact" & " Set "

        strSQL = strSQL & "SaleBaseID=" & lSaleBaseID & ","     '销售基地
        strSQL = strSQL & "ContactNo='" & G_objService.SB_FormatSQLString(strContactNo) & "',"     '联系人编号
        strSQL = strSQL & "ContactNameC='" & G_objService.SB_FormatSQLString(strContactNameC) & "',"       '联系人中文名
        strSQL = strSQL & "ContactNameE='" & G_objService.SB_FormatSQLString(strContactNameE) & "',"       '联系人英文名
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"       '记忆码
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","       '正式标记
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","     '删除标记
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"       '备注
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","     '下属层数
        strSQL = strSQL & "ContactType=" & lContactType & ","       '联系人类型
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"       '上级联系人
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"       '相关客户
        strSQL = strSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"      'Email
        strSQL = strSQL & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"     '手机
        strSQL = strSQL & "SexType=" & lSexType & ","       '性别
        strSQL = strSQL & "Caller='" & G_objService.SB_FormatSQLString(strCaller) & "',"     '称谓
        ' The date is written as text; the 1900-01-01 default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "BirthDay='" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"       '生日
        strSQL = strSQL & "ICQ='" & G_objService.SB_FormatSQLString(strICQ) & "',"      'ICQ
        strSQL = strSQL & "HomePage='" & G_objService.SB_FormatSQLString(strHomePage) & "',"     '主页
        strSQL = strSQL & "CountryCode='" & G_objService.SB_FormatSQLString(strCountryCode) & "',"       '国别地区
        strSQL = strSQL & "ZoneCode='" & G_objService.SB_FormatSQLString(strZoneCode) & "',"     '区号
        strSQL = strSQL & "FaxCode1='" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"     'Fax1
        strSQL = strSQL & "FaxCode2='" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"     'Fax2
        strSQL = strSQL & "HomeTel='" & G_objService.SB_FormatSQLString(strHomeTel) & "',"      '家庭TEL
        strSQL = strSQL & "WorkTel1='" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"     '办公室TEL1
        strSQL = strSQL & "WorkTel1Branch='" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"     '办公室TEL1分机
        strSQL = strSQL & "WorkTel2='" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"     '办公室TEL2
        strSQL = strSQL & "WorkTel2Branch='" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"     '办公室TEL2分机
        strSQL = strSQL & "ZipCode='" & G_objService.SB_FormatSQLString(strZipCode) & "',"      '邮编
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"      '地址
        strSQL = strSQL & "Position='" & G_objService.SB_FormatSQLString(strPosition) & "',"        '负责职位
        ' The last column has no trailing comma, so a new column must be added before it, or this
        ' line must gain a comma.
        strSQL = strSQL & "Department='" & G_objService.SB_FormatSQLString(strDepartment) & "'"     '主管部门

        ' With lMyContactID at -1 the WHERE reads MyContactID=-1; SaveToDB only calls this for
        ' syOSTChanged objects.
        strSQL = strSQL & " Where " & "MyContactID" & "=" & lMyContactID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT that names the 32 data columns and then a VALUES list in the same order.
    ''' The two lists must stay aligned column for column, because values are matched by position.
    ''' MyContactID is left out; SaveToDB reads the new key back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String       '制作新增命令
        Dim strSQL_Fields As String
        Dim strSQL_Values As String
        Dim strSQL As String

        strSQL_Fields = "Insert Into " & "MyContact" & " ("

        strSQL_Fields &= "SaleBaseID,"       '销售基地
        strSQL_Fields &= "ContactNo,"        '联系人编号
        strSQL_Fields &= "ContactNameC,"     '联系人中文名
        strSQL_Fields &= "ContactNameE,"     '联系人英文名
        strSQL_Fields &= "RemberCode,"       '记忆码
        strSQL_Fields &= "ValidFlag,"        '正式标记
        strSQL_Fields &= "DeleteFlag,"       '删除标记
        strSQL_Fields &= "Note,"     '备注
        strSQL_Fields &= "SubLevel,"     '下属层数
        strSQL_Fields &= "ContactType,"      '联系人类型
        strSQL_Fields &= "FatherNo,"     '上级联系人
        strSQL_Fields &= "ObjectNo,"     '相关客户
        strSQL_Fields &= "EMail,"        'Email
        strSQL_Fields &= "Mobile,"       '手机
        strSQL_Fields &= "SexType,"      '性别
        strSQL_Fields &= "Caller,"       '称谓
        strSQL_Fields &= "BirthDay,"     '生日
        strSQL_Fields &= "ICQ,"      'ICQ
        strSQL_Fields &= "HomePage,"     '主页
        strSQL_Fields &= "CountryCode,"      '国别地区
        strSQL_Fields &= "ZoneCode,"     '区号
        strSQL_Fields &= "FaxCode1,"     'Fax1
        strSQL_Fields &= "FaxCode2,"     'Fax2
        strSQL_Fields &= "HomeTel,"      '家庭TEL
        strSQL_Fields &= "WorkTel1,"      '办公室TEL1
        strSQL_Fields &= "WorkTel1Branch,"      '办公室TEL1分机
        strSQL_Fields &= "WorkTel2,"      '办公室TEL2
        strSQL_Fields &= "WorkTel2Branch,"      '办公室TEL2分机
        strSQL_Fields &= "ZipCode,"      '邮编
        strSQL_Fields &= "Address,"      '地址
        strSQL_Fields &= "Position,"      '负责职位
        strSQL_Fields &= "Department"      '主管部门

        strSQL_Fields &= ")"

        strSQL_Values = " Values("

        ' Fields never set since ClearData go in with their defaults, for example SaleBaseID -1
        ' and BirthDay 1900-01-01 00:00:00.
        strSQL_Values = strSQL_Values & lSaleBaseID & ","       '销售基地
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"      '联系人编号
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strContactNameC) & "',"        '联系人中文名
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strContactNameE) & "',"        '联系人英文名
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"      '记忆码
        strSQL_Values = strSQL_Values & lValidFlag & ","        '正式标记
        strSQL_Values = strSQL_Values & lDeleteFlag & ","       '删除标记
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strNote) & "',"       '备注
        strSQL_Values = strSQL_Values & lSubLevel & ","     '下属层数
        strSQL_Values = strSQL_Values & lContactType & ","      '联系人类型
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"      '上级联系人
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"      '相关客户
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"     'Email
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"     '手机
        strSQL_Values = strSQL_Values & lSexType & ","      '性别
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strCaller) & "',"     '称谓
        strSQL_Values = strSQL_Values & "'" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"     '生日
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strICQ) & "',"        'ICQ
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strHomePage) & "',"        '主页
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strCountryCode) & "',"       '国别地区
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strZoneCode) & "',"      '区号
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"       'Fax1
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"       'Fax2
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strHomeTel) & "',"        '家庭TEL
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"       '办公室TEL1
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"        '办公室TEL1分机
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"       '办公室TEL2
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"        '办公室TEL2分机
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"        '邮编
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"        '地址
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"       '负责职位
        strSQL_Values = strSQL_Values & "'" & G_objService.SB_FormatSQLString(strDepartment) & "'"       '主管部门

        strSQL_Values &= ")"

        strSQL = strSQL_Fields & strSQL_Values

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to syOSTNew, giving the same state as a new
    ''' object: the two key fields go to -1, other numbers to 0, strings to empty and the birthday
    ''' to 1900-01-01.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)       '清除数据
        lObjStatus = SysObjStatusConstants.syOSTNew
        lSaleBaseID = -1
        lMyContactID = -1
        strContactNo = ""
        strContactNameC = ""
        strContactNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        lContactType = 0
        strFatherNo = ""
        strObjectNo = ""
        strEMail = ""
        strMobile = ""
        lSexType = 0
        strCaller = ""
        ' Assigned from a string literal, which VB converts to a Date at run time.
        dtBirthDay = "1900-01-01"
        strICQ = ""
        strHomePage = ""
        strCountryCode = ""
        strZoneCode = ""
        strFaxCode1 = ""
        strFaxCode2 = ""
        strHomeTel = ""
        strWorkTel1 = ""
        strWorkTel1Branch = ""
        strWorkTel2 = ""
        strWorkTel2Branch = ""
        strZipCode = ""
        strAddress = ""
        strPosition = ""
        strDepartment = ""
    End Sub

    Private Sub SetDefaultNew()     '设置新对象初值
        ClearData()
    End Sub

    ''' <summary>
    ''' Only syOSTNoChange moves, and it moves to syOSTChanged; a new object stays syOSTNew, so
    ''' SaveToDB still inserts it, and syOSTEmpty is left alone. Example: after LoadFromDB, setting
    ''' Mobile to a different value makes the next SaveToDB run an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()      '状态变更时,标记对象已修改
        Select Case lObjStatus
            Case SysObjStatusConstants.syOSTNew     '对象数据为新增加

            Case SysObjStatusConstants.syOSTChanged     '对象数据已修改

            Case SysObjStatusConstants.syOSTNoChange    '对象数据有效,未修改
                lObjStatus = SysObjStatusConstants.syOSTChanged

            Case SysObjStatusConstants.syOSTEmpty       '对象数据为空

        End Select
    End Sub

End Class
