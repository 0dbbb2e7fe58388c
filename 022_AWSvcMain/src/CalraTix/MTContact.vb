' Keeps one row of the MTContact table in memory and moves it to and from the database through
' G_objService, which SetService assigns when given a connected server. LoadFromDB reads a row by
' ContactNo and marks the object saved. After that, each setter that really changes a value turns
' a saved object into an edited one. SaveToDB then issues an INSERT for a new object, an UPDATE
' for an edited one, or nothing for a saved one. Every statement is built as text from the fields,
' with strings passed through SB_FormatSQLString. The load, save and delete methods report failure
' by returning False and leaving text in ErrorMessage.
Option Strict Off
Option Explicit On


Imports AWSvcMain
Imports CalvoBex
Imports ADODB

Namespace Global.CalraTix
''' <summary>
''' One instance holds one contact keyed by ContactNo. The same instance can be pointed at another
''' row through LoadFromDB or CopyFromDB, or emptied through ClearData.
''' </summary>
Public Class MTContact
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: OBJ_NEW inserts, OBJ_EDIT updates and OBJ_SAVE writes nothing. ClearData
    ''' sets OBJ_NEW, and a load or a successful write sets OBJ_SAVE. OBJ_EDIT comes only from
    ''' ChangeObjStatus or the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants 		'对象状态
    ''' <summary>
    ''' Literal messages below overwrite this text, while the error handlers append ErrorToString()
    ''' to whatever it already held. Nothing in the class empties it, not even ClearData, so after a
    ''' success it can still carry an older message.
    ''' </summary>
    Private strErrorMsg As String 								'错误信息串

    ''' <summary>
    ''' Row key used in every Where clause. An empty value means no key yet: SaveToDB generates one
    ''' for a new object, and LoadFromDB, CopyFromDB and Delete fall back to it when given no key.
    ''' </summary>
    Private strContactNo As String '编号(Property)
    Private strContactNameC As String '职员名称(Property)
    Private strContactNameE As String '职员英文名(Property)
    Private strRemberCode As String '助记码(Property)
    Private lValidFlag As Integer '有效标记(0:无效 1:有效)(Property)
    Private lDeleteFlag As Integer '删除标记(Property)
    Private strNote As String '备注(Property)
    Private lSubLevel As Integer '限制用户(Property)
    Private lContactType As Integer '投资人员类型(Property)
    Private strFatherNo As String '父编号(Property)
    Private strObjectNo As String '隶属部门(Property)
    Private strEMail As String '电子邮件(Property)
    Private strMobile As String '移动电话(Property)
    Private lSexType As Integer '性别(0 女性 1 男性)(Property)
    Private strCaller As String '尊称(Property)
    Private dtBirthDay As Date '出生日期(Property)
    Private strICQ As String 'ICQ号(Property)
    Private strHomePage As String '个人主页(Property)
    Private strCountryCode As String '国别编号(Property)
    Private strZoneCode As String '区域编号(Property)
    Private strFaxCode1 As String '传真号1(Property)
    Private strFaxCode2 As String '传真号2(Property)
    Private strHomeTel As String '私宅电话(Property)
    Private strWorkTel1 As String '公司电话1(Property)
    Private strWorkTel1Branch As String '公司电话1-分机号(Property)
    Private strWorkTel2 As String '公司电话2(Property)
    Private strWorkTel2Branch As String '公司电话2-分机号(Property)
    Private strZipCode As String '邮编(Property)
    Private strAddress As String '地址(Property)
    Private strPosition As String '职位(Property)
    Private strDepartment As String '所属部门(Property)
    Private strClassNo As String '职位级别(Property)

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the server only if DB_IsConnect reports a live connection. Otherwise it returns
    ''' False and leaves G_objService as it was, so later database calls keep using the previous
    ''' service.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus, so a caller can force the next SaveToDB to insert
    ''' (OBJ_NEW), update (OBJ_EDIT) or skip (OBJ_SAVE). Any other value makes SaveToDB fail with
    ''' the state error.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lRightValue As SysConst.SysObjStatusConstants)
            If lObjStatus <> lRightValue Then
                lObjStatus = lRightValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key of a
    ''' saved object leaves it in OBJ_SAVE, so SaveToDB writes nothing. On an edited object, the
    ''' UPDATE targets the row with the new key.
    ''' </summary>
    Public Property ContactNo() As String
        Get
            ContactNo = strContactNo
        End Get
        Set(ByVal Value As String)
            strContactNo = Value
        End Set
    End Property

    Public Property ContactNameC() As String
        Get
            '职员名称
            ContactNameC = strContactNameC
        End Get
        Set(ByVal Value As String)
            ' Every data setter follows this pattern: an equal value exits early and keeps the
            ' status, while a different one calls ChangeObjStatus, which turns OBJ_SAVE into
            ' OBJ_EDIT. For example, after LoadFromDB, assigning the same name leaves SaveToDB
            ' nothing to write, while a new name makes it issue an UPDATE.
            If strContactNameC = Value Then Exit Property
            strContactNameC = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ContactNameE() As String
        Get
            '职员英文名
            ContactNameE = strContactNameE
        End Get
        Set(ByVal Value As String)
            If strContactNameE = Value Then Exit Property
            strContactNameE = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            '助记码
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            '有效标记(0:无效 1:有效)
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            '删除标记
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Note() As String
        Get
            '备注
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property
            strNote = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            '限制用户
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ContactType() As Integer
        Get
            '投资人员类型
            ContactType = lContactType
        End Get
        Set(ByVal Value As Integer)
            If lContactType = Value Then Exit Property
            lContactType = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            '隶属部门
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            If strObjectNo = Value Then Exit Property
            strObjectNo = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property EMail() As String
        Get
            EMail = strEMail
        End Get
        Set(ByVal Value As String)
            If strEMail = Value Then Exit Property
            strEMail = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Mobile = strMobile
        End Get
        Set(ByVal Value As String)
            If strMobile = Value Then Exit Property
            strMobile = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property SexType() As Integer
        Get
            SexType = lSexType
        End Get
        Set(ByVal Value As Integer)
            If lSexType = Value Then Exit Property
            lSexType = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Caller() As String
        Get
            '尊称
            Caller = strCaller
        End Get
        Set(ByVal Value As String)
            If strCaller = Value Then Exit Property
            strCaller = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property BirthDay() As Date
        Get
            '出生日期
            BirthDay = dtBirthDay
        End Get
        Set(ByVal Value As Date)
            ' Date equality compares the full date and time, so a value that differs only in its
            ' time part still marks the object edited.
            If dtBirthDay = Value Then Exit Property
            dtBirthDay = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ICQ() As String
        Get
            ICQ = strICQ
        End Get
        Set(ByVal Value As String)
            If strICQ = Value Then Exit Property
            strICQ = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property HomePage() As String
        Get
            HomePage = strHomePage
        End Get
        Set(ByVal Value As String)
            If strHomePage = Value Then Exit Property
            strHomePage = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property CountryCode() As String
        Get
            CountryCode = strCountryCode
        End Get
        Set(ByVal Value As String)
            If strCountryCode = Value Then Exit Property
            strCountryCode = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ZoneCode() As String
        Get
            '区域编码
            ZoneCode = strZoneCode
        End Get
        Set(ByVal Value As String)
            If strZoneCode = Value Then Exit Property
            strZoneCode = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property FaxCode1() As String
        Get
            FaxCode1 = strFaxCode1
        End Get
        Set(ByVal Value As String)
            If strFaxCode1 = Value Then Exit Property
            strFaxCode1 = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property FaxCode2() As String
        Get
            FaxCode2 = strFaxCode2
        End Get
        Set(ByVal Value As String)
            If strFaxCode2 = Value Then Exit Property
            strFaxCode2 = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property HomeTel() As String
        Get
            '私宅电话
            HomeTel = strHomeTel
        End Get
        Set(ByVal Value As String)
            If strHomeTel = Value Then Exit Property
            strHomeTel = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property WorkTel1() As String
        Get
            ' 单位电话
            WorkTel1 = strWorkTel1
        End Get
        Set(ByVal Value As String)
            If strWorkTel1 = Value Then Exit Property
            strWorkTel1 = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property WorkTel1Branch() As String
        Get
            ' 单位电话_分机号
            WorkTel1Branch = strWorkTel1Branch
        End Get
        Set(ByVal Value As String)
            If strWorkTel1Branch = Value Then Exit Property
            strWorkTel1Branch = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property WorkTel2() As String
        Get
            '单位电话2
            WorkTel2 = strWorkTel2
        End Get
        Set(ByVal Value As String)
            If strWorkTel2 = Value Then Exit Property
            strWorkTel2 = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property WorkTel2Branch() As String
        Get
            '单位电话_分机号
            WorkTel2Branch = strWorkTel2Branch
        End Get
        Set(ByVal Value As String)
            If strWorkTel2Branch = Value Then Exit Property
            strWorkTel2Branch = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            ZipCode = strZipCode
        End Get
        Set(ByVal Value As String)
            If strZipCode = Value Then Exit Property
            strZipCode = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Address() As String
        Get
            '通讯地址
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress = Value Then Exit Property
            strAddress = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Position() As String
        Get
            Position = strPosition
        End Get
        Set(ByVal Value As String)
            If strPosition = Value Then Exit Property
            strPosition = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property Department() As String
        Get
            '部门
            Department = strDepartment
        End Get
        Set(ByVal Value As String)
            If strDepartment = Value Then Exit Property
            strDepartment = Value
            ChangeObjStatus
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            ChangeObjStatus
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for strKey, or for the current ContactNo when strKey is empty, into the fields
    ''' and marks the object OBJ_SAVE. With both keys empty it returns False at once and leaves the
    ''' data and ErrorMessage untouched. Any other failure, including a key with no row, goes to the
    ''' handler, which calls ClearData. A failed load therefore leaves a blank OBJ_NEW object rather
    ''' than the previous contents.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        Dim bolRet As Boolean

        On Error GoTo LoadFromDB_Error

        If strKey = "" Then strKey = strContactNo

        If strKey = "" Then
            LoadFromDB = False : Exit Function
        End If

        bolRet = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                ' LoadDataFromDB fills every column except the key, so the key is copied here only
                ' once the row is known to exist.
                strContactNo = strKey
                bolRet = True
            Else
                GoTo LoadFromDB_Error
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Error
        End If

        ' Assigned directly rather than through ChangeObjStatus, because the fields were just
        ' filled from the database and match it.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVE
        LoadFromDB = bolRet
        Exit Function

' Both the no-connection path and the row-not-found path land here. ClearData also resets
' ContactNo, so a retry with an empty key returns False.
LoadFromDB_Error:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Prepares the object to be saved as a new record holding another row's data. When the key is
    ''' the one already loaded and the object is still OBJ_SAVE, the fields are reused without a
    ''' read; otherwise the row is loaded first. A False result means the load failed and LoadFromDB
    ''' has cleared the fields.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        '版本改变后，保存状态的复制是无意义的
        '如果返回为False，则调用者无需在使用对象内容、应重新调用该函数把对象内容重新调入
        If strKey = "" Then strKey = strContactNo

        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strContactNo And lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVE Then
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            ' ContactNo still holds the source key, so SaveToDB finds that key taken and fails
            ' unless the caller changes or empties ContactNo first. An empty key makes SaveToDB
            ' draw a new one.
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and moves it to OBJ_SAVE on success. A status of
    ''' OBJ_SAVE returns True without touching the database. A failed INSERT or UPDATE leaves the
    ''' status unchanged, so the call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo SaveToDB_Error

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OBJ_NEW
                    '新增，有些字段需要在此时取得
                    If strContactNo.Length = 0 Then
                        strContactNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTMaintainContact, SysConst.MTContactConstants.Num_NO) _
                                            , G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.MTMaintainContact, SysConst.MTContactConstants.Alpha_NO) _
                                            , "", SysConst.MTContactConstants.DigitNum_NO)
                    End If
                    ' An empty ClassNo takes the DEFAULT_CLS_NO parameter value. Both defaults are
                    ' filled before CheckKeyExist and the INSERT, because GetInsertSQL reads them
                    ' from the fields.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(SysConst.LGParaConstants.DEFAULT_CLS_NO)
                    End If

                    ' Duplicate keys are refused before the INSERT. This path exits directly
                    ' rather than through the handler, so no ErrorToString text follows the
                    ' message, and the generated key and ClassNo stay in the fields.
                    If CheckKeyExist(strContactNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If

                    If G_objService.DB_ExecUpdateSQL(GetInsertSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVE
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Error
                    End If

                ' The UPDATE rewrites every column from the fields, not only the changed ones.
                ' Values changed in the database since the load are therefore overwritten.
                Case SysConst.SysObjStatusConstants.OBJ_EDIT
                    If G_objService.DB_ExecUpdateSQL(GetUpdateSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVE
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Error
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_SAVE
                    SaveToDB = True
                ' Reached for OBJ_DEL or for any value set through ObjStatus outside the three
                ' handled states.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Error
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Error
        End If

        Exit Function
' Status is not touched here, so an object whose write failed keeps OBJ_NEW or OBJ_EDIT.
SaveToDB_Error:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes the row for strKey, or for the current ContactNo when strKey is empty, then clears
    ''' this object. The clear happens even when strKey names a different row, so deleting another
    ''' contact through this object also discards the contact it held. A missing connection or a
    ''' failed statement returns False and leaves the fields as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean

        Dim strSql As String

        On Error GoTo Delete_Error

        'strKey="" then Del current record

        If strKey.Length = 0 Then strKey = strContactNo

        If strKey.Length = 0 Then
            Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            ' The key goes through SB_FormatSQLString before being placed inside quotes, as every
            ' text value does in this class.
            strSql = "Delete From MTContact Where ContactNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' OBJ_DEL lasts only until ClearData below sets OBJ_NEW. After a successful
                ' delete, ObjStatus reads OBJ_NEW and the object can be filled and saved as a new
                ' record.
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_DEL
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Error
            End If

            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Error
        End If

        ClearData()

        Exit Function
Delete_Error:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Assigns straight to the backing fields, bypassing the setters, so ChangeObjStatus is not
    ''' called during a load; LoadFromDB sets the status afterwards. When no row matches, it returns
    ''' False without touching the fields.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        Dim rsTemp As Recordset

        ' The label shares the function's name. An exception from the query or from any column
        ' read jumps there, appends the error text and closes the recordset if one was opened.
        ' Fields already assigned keep their new values until LoadFromDB's ClearData runs.
        On Error GoTo LoadDataFromDB

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From MTContact Where ContactNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' An empty result closes the recordset and returns False, which LoadFromDB treats the same
        ' as an error.
        If rsTemp.EOF Then rsTemp.Close() : LoadDataFromDB = False : Exit Function

        LoadDataFromDB = True

        strContactNameC = G_objService.SB_MyTrim(rsTemp.Fields("ContactNameC").Value)            '职员名称
        strContactNameE = G_objService.SB_MyTrim(rsTemp.Fields("ContactNameE").Value)            '职员英文名
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)            '助记码
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)            '有效标记(0:无效 1:有效)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)            '删除标记
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)            '备注
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)            '限制用户
        lContactType = G_objService.SB_MyVal(rsTemp.Fields("ContactType").Value)            '投资人员类型
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)              '父编号
        strObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("ObjectNo").Value)            '隶属部门
        strEMail = G_objService.SB_MyTrim(rsTemp.Fields("EMail").Value)            '电子邮件
        strMobile = G_objService.SB_MyTrim(rsTemp.Fields("Mobile").Value)            '移动电话
        lSexType = G_objService.SB_MyVal(rsTemp.Fields("SexType").Value)            '性别(0 女性 1 男性)
        strCaller = G_objService.SB_MyTrim(rsTemp.Fields("Caller").Value)            '尊称
        dtBirthDay = G_objService.DB_MyDate(rsTemp.Fields("BirthDay").Value)            '出生日期
        strICQ = G_objService.SB_MyTrim(rsTemp.Fields("ICQ").Value)            'ICQ号
        strHomePage = G_objService.SB_MyTrim(rsTemp.Fields("HomePage").Value)            '个人主页
        strCountryCode = G_objService.SB_MyTrim(rsTemp.Fields("CountryCode").Value)            '国别编号
        strZoneCode = G_objService.SB_MyTrim(rsTemp.Fields("ZoneCode").Value)
        strFaxCode1 = G_objService.SB_MyTrim(rsTemp.Fields("FaxCode1").Value)            '传真号1
        strFaxCode2 = G_objService.SB_MyTrim(rsTemp.Fields("FaxCode2").Value)            '传真号2
        strHomeTel = G_objService.SB_MyTrim(rsTemp.Fields("HomeTel").Value)            '私宅电话
        strWorkTel1 = G_objService.SB_MyTrim(rsTemp.Fields("WorkTel1").Value)            ' 单位电话
        strWorkTel1Branch = G_objService.SB_MyTrim(rsTemp.Fields("WorkTel1Branch").Value)            ' 单位电话_分机号
        strWorkTel2 = G_objService.SB_MyTrim(rsTemp.Fields("WorkTel2").Value)            '单位电话2
        strWorkTel2Branch = G_objService.SB_MyTrim(rsTemp.Fields("WorkTel2Branch").Value)            '单位电话_分机号
        strZipCode = G_objService.SB_MyTrim(rsTemp.Fields("ZipCode").Value)
        strAddress = G_objService.SB_MyTrim(rsTemp.Fields("Address").Value)            '通讯地址
        strPosition = G_objService.SB_MyTrim(rsTemp.Fields("Position").Value)
        strDepartment = G_objService.SB_MyTrim(rsTemp.Fields("Department").Value)            '部门
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)

        rsTemp.Close()
        Exit Function
LoadDataFromDB:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not rsTemp Is Nothing Then rsTemp.Close()

    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column except ContactNo, keyed by the current ContactNo.
    ''' Text values are quoted after SB_FormatSQLString, integers are appended as bare numbers, and
    ''' the birthday becomes a quoted date-time literal. For example, the default birthday becomes
    ''' BirthDay='1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSql As String

        strSql = "Update MTContact Set "

        strSql = strSql & "ContactNameC='" & G_objService.SB_FormatSQLString(strContactNameC) & "',"            '职员名称
        strSql = strSql & "ContactNameE='" & G_objService.SB_FormatSQLString(strContactNameE) & "',"            '职员英文名
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"            '助记码
        strSql = strSql & "ValidFlag=" & lValidFlag & ","            '有效标记(0:无效 1:有效)
        strSql = strSql & "DeleteFlag=" & lDeleteFlag & ","            '删除标记
        strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"            '备注
        strSql = strSql & "SubLevel=" & lSubLevel & ","            '限制用户
        strSql = strSql & "ContactType=" & lContactType & ","            '投资人员类型
        strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "'," '父编号
        strSql = strSql & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"            '隶属部门
        strSql = strSql & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"            '电子邮件
        strSql = strSql & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"            '移动电话
        strSql = strSql & "SexType=" & lSexType & ","            '性别(0 女性 1 男性)
        strSql = strSql & "Caller='" & G_objService.SB_FormatSQLString(strCaller) & "',"            '尊称
        ' Uses a fixed year-month-day pattern with a 24-hour clock, so the time part is kept in
        ' full in the stored value.
        strSql = strSql & "BirthDay='" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"            '出生日期
        strSql = strSql & "ICQ='" & G_objService.SB_FormatSQLString(strICQ) & "',"            'ICQ号
        strSql = strSql & "HomePage='" & G_objService.SB_FormatSQLString(strHomePage) & "',"            '个人主页
        strSql = strSql & "CountryCode='" & G_objService.SB_FormatSQLString(strCountryCode) & "',"            '国别编号
        strSql = strSql & "ZoneCode='" & G_objService.SB_FormatSQLString(strZoneCode) & "',"            '区域编号
        strSql = strSql & "FaxCode1='" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"            '传真号1
        strSql = strSql & "FaxCode2='" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"            '传真号2
        strSql = strSql & "HomeTel='" & G_objService.SB_FormatSQLString(strHomeTel) & "',"            '私宅电话
        strSql = strSql & "WorkTel1='" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"            ' 单位电话
        strSql = strSql & "WorkTel1Branch='" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"            ' 单位电话_分机号
        strSql = strSql & "WorkTel2='" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"            '单位电话2
        strSql = strSql & "WorkTel2Branch='" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"            '单位电话_分机号
        strSql = strSql & "ZipCode='" & G_objService.SB_FormatSQLString(strZipCode) & "',"            '邮编
        strSql = strSql & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"            '通讯地址
        strSql = strSql & "Position='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' The last column has no trailing comma, so a column added after it must add one here.
        strSql = strSql & "Department='" & G_objService.SB_FormatSQLString(strDepartment) & "'"                                                 '部门

        ' The key is read from strContactNo when the statement is built. A key changed through
        ' ContactNo since the load therefore updates that other row, not the loaded one.
        strSql = strSql & " Where ContactNo='" & G_objService.SB_FormatSQLString(strContactNo) & "'"

        GetUpdateSQL = strSql

    End Function

    ''' <summary>
    ''' The column list and the value list are built in the same order, 32 entries each, including
    ''' ContactNo. A column added to one list must be added at the same position in the other, or
    ''' values land in the wrong columns or the statement fails.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSql As String

        strSql = "Insert Into MTContact ("
        strSql = strSql & "ContactNo,"
        strSql = strSql & "ContactNameC,"            '职员名称
        strSql = strSql & "ContactNameE,"            '职员英文名
        strSql = strSql & "RemberCode,"            '助记码
        strSql = strSql & "ValidFlag,"            '有效标记(0:无效 1:有效)
        strSql = strSql & "DeleteFlag,"            '删除标记
        strSql = strSql & "Note,"            '备注
        strSql = strSql & "SubLevel,"            '限制用户
        strSql = strSql & "ContactType,"            '投资人员类型
        strSql = strSql & "FatherNo," '父编号
        strSql = strSql & "ObjectNo,"            '隶属部门
        strSql = strSql & "EMail,"            '电子邮件
        strSql = strSql & "Mobile,"            '移动电话
        strSql = strSql & "SexType,"            '性别(0 女性 1 男性)
        strSql = strSql & "Caller,"            '尊称
        strSql = strSql & "BirthDay,"            '出生日期
        strSql = strSql & "ICQ,"            'ICQ号
        strSql = strSql & "HomePage,"            '个人主页
        strSql = strSql & "CountryCode,"            '国别编号
        strSql = strSql & "ZoneCode,"            '区域编号
        strSql = strSql & "FaxCode1,"            '传真号1
        strSql = strSql & "FaxCode2,"            '传真号2
        strSql = strSql & "HomeTel,"            '私宅电话
        strSql = strSql & "WorkTel1,"            ' 单位电话
        strSql = strSql & "WorkTel1Branch,"            ' 单位电话_分机号
        strSql = strSql & "WorkTel2,"            '单位电话2
        strSql = strSql & "WorkTel2Branch,"            '单位电话_分机号
        strSql = strSql & "ZipCode,"            '邮编
        strSql = strSql & "Address,"            '通讯地址
        strSql = strSql & "Position,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "Department"                    '部门
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNameC) & "',"            '职员名称
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNameE) & "',"            '职员英文名
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"            '助记码
        strSql = strSql & lValidFlag & ","            '有效标记(0:无效 1:有效)
        strSql = strSql & lDeleteFlag & ","            '删除标记
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"            '备注
        strSql = strSql & lSubLevel & ","            '限制用户
        strSql = strSql & lContactType & ","            '投资人员类型
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "'," '父编号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"            '隶属部门
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"            '电子邮件
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"            '移动电话
        strSql = strSql & lSexType & ","            '性别(0 女性 1 男性)
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCaller) & "',"            '尊称
        strSql = strSql & "'" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"            '出生日期
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strICQ) & "',"            'ICQ号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHomePage) & "',"            '个人主页
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCountryCode) & "',"            '国别编号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strZoneCode) & "',"            '区域编号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"            '传真号1
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"            '传真号2
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHomeTel) & "',"            '私宅电话
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"            ' 单位电话
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"            ' 单位电话_分机号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"            '单位电话2
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"            '单位电话_分机号
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"            '邮编
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"            '通讯地址
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartment) & "'"                                                '部门

        strSql = strSql & ")"

        GetInsertSQL = strSql

    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to OBJ_NEW, so the next SaveToDB inserts;
    ''' ErrorMessage is kept. Called by New, by a failed LoadFromDB and by a successful Delete.
    ''' </summary>
    Public Sub ClearData()

        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
        strContactNo = ""
        strContactNameC = ""
        strContactNameE = ""
        strRemberCode = ""
        ' A contact created without setting these flags is stored with ValidFlag 1 and DeleteFlag
        ' 0.
        lValidFlag = 1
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
        ' Default birthday. BirthDay is always written into the SQL, so an unset one is stored as
        ' this date.
        dtBirthDay = CDate("1900-01-01")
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
        strClassNo = ""

    End Sub

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only OBJ_SAVE changes, becoming OBJ_EDIT. An OBJ_NEW object stays new while it is edited, so
    ''' it is still inserted, and OBJ_EDIT or OBJ_DEL stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        '此函数根据当前对象的状态确定保存对象的状态

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
                'Do Nothing
            Case SysConst.SysObjStatusConstants.OBJ_EDIT
                'Do Nothing
            Case SysConst.SysObjStatusConstants.OBJ_SAVE
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_EDIT
            Case SysConst.SysObjStatusConstants.OBJ_DEL
                'Do Nothing
        End Select

    End Sub

    ''' <summary>
    ''' Returns True when a row with this ContactNo exists. It has no handler of its own, so a query
    ''' error propagates to SaveToDB, whose handler reports it.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean

        Dim rsTemp As Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select ContactNo From MTContact Where ContactNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        CheckKeyExist = Not rsTemp.EOF
        rsTemp.Close()

    End Function

End Class
End Namespace
