' Maps one row of the CRMAddress table, keyed by SalesAddressID, onto an in-memory object and
' records whether that row needs an insert, an update or nothing. Each property setter calls
' ChangeObjStatus when its value actually changes, which moves an unchanged object to UPDATE,
' while ClearData resets everything to a blank INSERT object with ID -1. LoadFromDB hands the read
' to LoadDataFromDB and marks the object unchanged; SaveToDB picks GetInsertSQL or GetUpdateSQL by
' status; CopyFromDB turns a loaded row into a new INSERT. All database work goes through
' G_objService, which SetService replaces only with a server that reports a connection.
Option Strict Off
Option Explicit On
Imports ADODB

''' <summary>
''' Each private field below holds one CRMAddress column, and the status field decides what SaveToDB
''' will write for them.
''' </summary>
Public Class CRMAddress
    Inherits CalvoBex.SysBaseCargo


    '对象状态,错误信息
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Fixed messages replace this text, but every error handler appends ErrorToString output to
    ''' whatever is already here, so earlier text can remain until a caller clears ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String
    '实体类属性定义
    Private lSalesAddressID As Integer
    Private strAddressName As String
    Private strAddressRemberCode As String
    Private strCRMBaseNo As String
    Private lValidFlag As Integer
    Private strContactPersonNo As String
    Private strContactTel As String
    Private strContactEmail As String
    Private strProvinceNo As String
    Private strCityNo As String
    Private strCountryNo As String
    Private strDetailedAddress As String
    Private lCRMBaseBelongFlag As Integer
    Private lAddressType As Integer
    Private strAddressRemarks As String
    Private strMakingPersonNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, so an object that was never loaded or assigned writes
    ''' '1900-01-01 00:00:00' into the MakingDate column.
    ''' </summary>
    Private dtMakingDate As Date
    Private strCRMProObjectNo As String


    Public Sub New()
        ' Starting through ClearData means a new object has status INSERT, ID -1, empty strings
        ' and zero flags, so calling SaveToDB at once inserts a blank row.
        Call SetDefaultNew()
    End Sub

    '设置服务器对象
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' When the server is not connected the current G_objService reference is kept and False is
        ' returned.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc

            Return True

        Else

            Return False

        End If
    End Function

    '对象状态属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is written directly with no transition check, so a caller can force any
            ' state, including DELETE, which SaveToDB refuses with an error.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    '错误信息属性
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal sValue As String)
            strErrorMsg = sValue
        End Set
    End Property

    Public Property SalesAddressID() As Integer
        Get
            SalesAddressID = lSalesAddressID
        End Get
        Set(ByVal iValue As Integer)
            ' Unlike the other setters this does not call ChangeObjStatus; it only changes which
            ' row LoadFromDB and Delete use by default and which row the UPDATE in GetUpdateSQL
            ' targets.
            lSalesAddressID = iValue
        End Set
    End Property

    Public Property AddressName() As String
        Get
            AddressName = strAddressName
        End Get
        Set(ByVal sValue As String)
            ' Assigning an equal value skips ChangeObjStatus, so after a load setting AddressName
            ' "A" to "A" leaves status NONE and SaveToDB writes nothing, while setting it to "B"
            ' moves it to UPDATE; with VB string comparison, Nothing and "" count as equal here.
            If strAddressName <> sValue Then
                strAddressName = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddressRemberCode() As String
        Get
            AddressRemberCode = strAddressRemberCode
        End Get
        Set(ByVal sValue As String)
            If strAddressRemberCode <> sValue Then
                strAddressRemberCode = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(ByVal sValue As String)
            If strCRMBaseNo <> sValue Then
                strCRMBaseNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal iValue As Integer)
            If lValidFlag <> iValue Then
                lValidFlag = iValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactPersonNo() As String
        Get
            ContactPersonNo = strContactPersonNo
        End Get
        Set(ByVal sValue As String)
            If strContactPersonNo <> sValue Then
                strContactPersonNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactTel() As String
        Get
            ContactTel = strContactTel
        End Get
        Set(ByVal sValue As String)
            If strContactTel <> sValue Then
                strContactTel = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactEmail() As String
        Get
            ContactEmail = strContactEmail
        End Get
        Set(ByVal sValue As String)
            If strContactEmail <> sValue Then
                strContactEmail = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProvinceNo() As String
        Get
            ProvinceNo = strProvinceNo
        End Get
        Set(ByVal sValue As String)
            If strProvinceNo <> sValue Then
                strProvinceNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal sValue As String)
            If strCityNo <> sValue Then
                strCityNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CountryNo() As String
        Get
            CountryNo = strCountryNo
        End Get
        Set(ByVal sValue As String)
            If strCountryNo <> sValue Then
                strCountryNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DetailedAddress() As String
        Get
            DetailedAddress = strDetailedAddress
        End Get
        Set(ByVal sValue As String)
            If strDetailedAddress <> sValue Then
                strDetailedAddress = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseBelongFlag() As Integer
        Get
            CRMBaseBelongFlag = lCRMBaseBelongFlag
        End Get
        Set(ByVal iValue As Integer)
            If lCRMBaseBelongFlag <> iValue Then
                lCRMBaseBelongFlag = iValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddressType() As Integer
        Get
            AddressType = lAddressType
        End Get
        Set(ByVal iValue As Integer)
            If lAddressType <> iValue Then
                lAddressType = iValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddressRemarks() As String
        Get
            AddressRemarks = strAddressRemarks
        End Get
        Set(ByVal sValue As String)
            If strAddressRemarks <> sValue Then
                strAddressRemarks = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal sValue As String)
            If strMakingPersonNo <> sValue Then
                strMakingPersonNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal dValue As Date)
            ' The same equality guard applies to dates, so assigning the loaded MakingDate again
            ' does not mark the object as changed.
            If dtMakingDate <> dValue Then
                dtMakingDate = dValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMProObjectNo() As String
        Get
            CRMProObjectNo = strCRMProObjectNo
        End Get
        Set(ByVal sValue As String)
            If strCRMProObjectNo <> sValue Then
                strCRMProObjectNo = sValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中加载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '定义有关变量
        Dim bReturn As Boolean

        '出错跳转
        On Error GoTo L1

        '如果未曾指定编号,则使用对象内部编号
        If lKey < 0 Then lKey = lSalesAddressID

        '如果没有编号,则退出
        If lKey < 0 Then
            ' Leaving here returns the Boolean default False without touching the error text; for
            ' example a freshly cleared object falls back to ID -1 and stops here.
            Exit Function
        End If

        '缺省返回
        bReturn = False

        '检查数据库联结情况,如果未曾联结，则返回
        If G_objService.DB_IsConnect = True Then

            '调用另一函数加载数据
            If LoadDataFromDB(lKey) = True Then
                '加载成功,记录当前编号
                lSalesAddressID = lKey
                ' LoadDataFromDB already copied the ID from the row, so storing lKey again keeps
                ' the same value.
                bReturn = True
            Else
                '加载失败,则中断
                GoTo L1
            End If

        Else

            ' Without a connection no query is attempted, and the jump to L1 below also wipes any
            ' fields the object held.
            strErrorMsg = "没有数据库联结!"
            GoTo L1

        End If

        '设置当前对象状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE

        '返回
        Return bReturn

' Every failure path ends here: ClearData leaves a blank INSERT object with ID -1 rather than a
' half-filled one, and Exit Function returns False because bReturn is never returned. The status
' NONE above is reached only on success.
L1:
        '清除数据
        Call ClearData(False)
        ' When LoadDataFromDB failed it has already appended its own error text, and this appends
        ' more after it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function


    '从数据库中加载数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        '如果未曾指定编号,则使用对象内部编号
        If lKey < 0 Then lKey = lSalesAddressID

        '如果没有编号,则退出
        If lKey < 0 Then
            ' With no explicit key and no stored ID there is nothing to copy, so the Boolean
            ' default False is returned with no message.
            Exit Function
        End If

        '直接拷贝
        '条件:编号相同,当前对象状态为未修改,则只需改变状态即可.
        If lKey = lSalesAddressID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE Then
            ' When the object already holds this row unchanged its fields match the database, so
            ' it only detaches: loaded row 42 with status NONE becomes ID -1 and INSERT with no
            ' query, and the next SaveToDB inserts a second row with a new key.
            lSalesAddressID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT
            Return True
        End If


        ' In any other case, including edited fields (status UPDATE), the row is read again and
        ' local edits are lost; on failure LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) = True Then      '加载数据,加载成功返回真
            lSalesAddressID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT
            Return True
        Else
            Return False
        End If


    End Function
    '将数据存入数据库
    '根据对象状态分为新增、修改两种情况
    Public Function SaveToDB() As Boolean

        '准备有关的变量
        Dim strSQL As String
        ' bReturn stays False unless a branch below sets it.
        Dim bReturn As Boolean

        '出错跳转
        On Error GoTo L1

        '检查数据库联结情况,如果未曾联结，则报错返回
        If G_objService.DB_IsConnect = True Then

            ' The status decides the SQL; the property setters, ChangeObjStatus, LoadFromDB and
            ' ClearData are the only code here that move it.
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT

                    ' The INSERT omits SalesAddressID, so the database assigns the key, and the
                    ' value returned by DB_GetInsertID becomes this object's ID.
                    strSQL = GetInsertSQL()
                    '插入新记录并再次获取当前ID
                    lSalesAddressID = G_objService.DB_GetInsertID(strSQL, False)

                    ' A returned ID of 0 or less counts as failure; the status stays INSERT, so a
                    ' later SaveToDB attempts the insert again.
                    If lSalesAddressID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_UPDATE

                    ' The UPDATE rewrites every column of the row whose key is the current
                    ' lSalesAddressID, so the object must have been loaded or saved first.
                    strSQL = GetUpdateSQL()
                    '更新记录
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged object needs no SQL and reports success without contacting the
                ' database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE
                    bReturn = True
                ' DELETE and any other value reach here; SaveToDB never issues a DELETE, which is
                ' left to the Delete method.
                Case Else

                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bReturn

' The status is left as it was, so after a failed save the same insert or update can be retried.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    '从数据库中删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' An explicit key lets a caller delete any row, but the object is cleared afterwards
        ' whichever row was deleted.
        Dim strSQL As String
        Dim bReturn As Boolean

        '出错跳转
        On Error GoTo L1

        '如果未曾指定编号,则使用对象内部编号
        If lKey < 0 Then lKey = lSalesAddressID

        '如果没有编号,则报错退出
        If lKey < 0 Then
            ' Unlike LoadFromDB, a missing key here sets an error message for the caller.
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If


        '设置缺省返回值
        bReturn = False

        '检查数据库联结情况,如果未曾联结，则退出
        If G_objService.DB_IsConnect = True Then

            '生成删除的SQL
            strSQL = "Delete From CRMAddress " & "Where SalesAddressID= " & CStr(lKey)
            ' DB_ExecUpdateSQL runs the DELETE; a False result is treated as failure and jumps to
            ' L1 with the object left unchanged.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The object is marked as new so that saving it again would insert rather than
                ' update a row that is gone; ClearData below also sets INSERT and blanks every
                ' field.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清除数据
        Call ClearData(False)

        Return bReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    '从数据库中加载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Only the fields are filled here; status changes are left to the caller, LoadFromDB.
        Dim strSQL As String
        Dim objTmpRec As ADODB.Recordset

        '出错跳转
        On Error GoTo L0

        '生成查询的SQL
        strSQL = "Select * From CRMAddress " & "Where SalesAddressID = " & CStr(lKey)

        '执行SQL获取记录集
        objTmpRec = G_objService.DB_ExecSelectSQL(strSQL, False)

        '获取数据

        If objTmpRec.EOF = True Then
            ' No row matches the key, so False is returned without an error message and the fields
            ' keep their previous values.
            LoadDataFromDB = False
            objTmpRec.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Columns are read by name, so a missing or renamed column raises an error and jumps to
        ' L0.
        lSalesAddressID = G_objService.SB_MyVal(objTmpRec.Fields("SalesAddressID").Value)
        strAddressName = G_objService.SB_MyTrim(objTmpRec.Fields("AddressName").Value)
        strAddressRemberCode = G_objService.SB_MyTrim(objTmpRec.Fields("AddressRemberCode").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(objTmpRec.Fields("CRMBaseNo").Value)
        lValidFlag = G_objService.SB_MyVal(objTmpRec.Fields("ValidFlag").Value)
        strContactPersonNo = G_objService.SB_MyTrim(objTmpRec.Fields("ContactPersonNo").Value)
        strContactTel = G_objService.SB_MyTrim(objTmpRec.Fields("ContactTel").Value)
        strContactEmail = G_objService.SB_MyTrim(objTmpRec.Fields("ContactEmail").Value)
        strProvinceNo = G_objService.SB_MyTrim(objTmpRec.Fields("ProvinceNo").Value)
        strCityNo = G_objService.SB_MyTrim(objTmpRec.Fields("CityNo").Value)
        strCountryNo = G_objService.SB_MyTrim(objTmpRec.Fields("CountryNo").Value)
        strDetailedAddress = G_objService.SB_MyTrim(objTmpRec.Fields("DetailedAddress").Value)
        lCRMBaseBelongFlag = G_objService.SB_MyVal(objTmpRec.Fields("CRMBaseBelongFlag").Value)
        lAddressType = G_objService.SB_MyVal(objTmpRec.Fields("AddressType").Value)
        strAddressRemarks = G_objService.SB_MyTrim(objTmpRec.Fields("AddressRemarks").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objTmpRec.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objTmpRec.Fields("MakingDate").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(objTmpRec.Fields("CRMProObjectNo").Value)
        objTmpRec.Close()

        Exit Function

' If the error occurs partway through the field list, earlier fields already hold new values;
' LoadFromDB then calls ClearData, which removes that mix.
L0:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' objTmpRec is still Nothing when the query call itself failed, so the Nothing check must
        ' come first, and the state check avoids closing a recordset that is not open.
        If Not objTmpRec Is Nothing AndAlso objTmpRec.State = ADODB.ObjectStateEnum.adStateOpen Then objTmpRec.Close()
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Every column is rewritten rather than only the changed ones; text values are quoted and
    ''' passed through SB_FormatSQLString, while integers go in unquoted through CStr, for example
    ''' ValidFlag=1.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update CRMAddress Set "

        GetUpdateSQL = GetUpdateSQL & "AddressName='" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        GetUpdateSQL = GetUpdateSQL & "AddressRemberCode='" & G_objService.SB_FormatSQLString(strAddressRemberCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "ContactPersonNo='" & G_objService.SB_FormatSQLString(strContactPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ContactTel='" & G_objService.SB_FormatSQLString(strContactTel) & "',"
        GetUpdateSQL = GetUpdateSQL & "ContactEmail='" & G_objService.SB_FormatSQLString(strContactEmail) & "',"
        GetUpdateSQL = GetUpdateSQL & "ProvinceNo='" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CountryNo='" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "DetailedAddress='" & G_objService.SB_FormatSQLString(strDetailedAddress) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMBaseBelongFlag=" & CStr(lCRMBaseBelongFlag) & ","
        GetUpdateSQL = GetUpdateSQL & "AddressType=" & CStr(lAddressType) & ","
        GetUpdateSQL = GetUpdateSQL & "AddressRemarks='" & G_objService.SB_FormatSQLString(strAddressRemarks) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The 24-hour pattern keeps times after noon apart from morning ones; a value of 2 p.m.
        ' becomes 14:00:00.
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' As the last column it has no trailing comma, so a column added after it must add the
        ' comma here.
        GetUpdateSQL = GetUpdateSQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "'"

        ' SalesAddressID itself is never in the Set list, so the key of a stored row cannot change
        ' through this statement.
        GetUpdateSQL = GetUpdateSQL & " Where SalesAddressID=" & CStr(lSalesAddressID)

    End Function

    ''' <summary>
    ''' The column list and the value list are matched by position, so a new column must be added at
    ''' the same place in both halves or values land in the wrong columns.
    ''' </summary>
    Friend Function GetInsertSQL() As String

        GetInsertSQL = "Insert Into CRMAddress ("

        '插入需要更新的字段
        GetInsertSQL = GetInsertSQL & "AddressName,"
        GetInsertSQL = GetInsertSQL & "AddressRemberCode,"
        GetInsertSQL = GetInsertSQL & "CRMBaseNo,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"
        GetInsertSQL = GetInsertSQL & "ContactPersonNo,"
        GetInsertSQL = GetInsertSQL & "ContactTel,"
        GetInsertSQL = GetInsertSQL & "ContactEmail,"
        GetInsertSQL = GetInsertSQL & "ProvinceNo,"
        GetInsertSQL = GetInsertSQL & "CityNo,"
        GetInsertSQL = GetInsertSQL & "CountryNo,"
        GetInsertSQL = GetInsertSQL & "DetailedAddress,"
        GetInsertSQL = GetInsertSQL & "CRMBaseBelongFlag,"
        GetInsertSQL = GetInsertSQL & "AddressType,"
        GetInsertSQL = GetInsertSQL & "AddressRemarks,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        ' This is the last column before the list is closed, so it carries no comma.
        GetInsertSQL = GetInsertSQL & "CRMProObjectNo"

        GetInsertSQL = GetInsertSQL & ") Values("

        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAddressRemberCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        GetInsertSQL = GetInsertSQL & CStr(lValidFlag) & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactTel) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactEmail) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDetailedAddress) & "',"
        GetInsertSQL = GetInsertSQL & CStr(lCRMBaseBelongFlag) & ","
        GetInsertSQL = GetInsertSQL & CStr(lAddressType) & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAddressRemarks) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written in the same quoted 24-hour format as GetUpdateSQL.
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "'"

        GetInsertSQL = GetInsertSQL & ")"

    End Function


    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        '设置对象状态为新增
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT

        '清除各字段的值
        lSalesAddressID = -1
        ' Strings become empty and integers zero rather than keeping old values, so GetInsertSQL
        ' produces '' and 0 for any field the caller leaves unset.
        strAddressName = ""
        strAddressRemberCode = ""
        strCRMBaseNo = ""
        lValidFlag = 0
        strContactPersonNo = ""
        strContactTel = ""
        strContactEmail = ""
        strProvinceNo = ""
        strCityNo = ""
        strCountryNo = ""
        strDetailedAddress = ""
        lCRMBaseBelongFlag = 0
        lAddressType = 0
        strAddressRemarks = ""
        strMakingPersonNo = ""
        ' CDate parses the ISO-style literal, giving the same default that GetInsertSQL writes as
        ' '1900-01-01 00:00:00'.
        dtMakingDate = CDate("1900-01-01")
        strCRMProObjectNo = ""

    End Sub


    '设置缺省值为新增
    Private Sub SetDefaultNew()
        ' Each new object therefore starts in the same state as one reset by a failed load or by
        ' Delete.
        Call ClearData(False)
    End Sub

    '根据当前状况设置动作
    Private Sub ChangeObjStatus()
        ' Only NONE moves to UPDATE; an INSERT object stays INSERT so its edits go into the
        ' eventual insert, and UPDATE and DELETE stay as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_INSERT
                '当前对象为插入状况,则本方法不产生效果
            Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_UPDATE
                '当前对象为修改状况,则本方法不产生效果
            Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_NONE
                '当前对象为未修改状况,则设置为修改状况
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_UPDATE
            ' Status values not listed in this Select are left unchanged.
            Case CalvoBex.SysConst.SysObjStatusConstants.SOS_STATUS_DELETE
                '当前对象为删除状况,则本方法不产生效果
        End Select
    End Sub


End Class
