' Holds one row of the MTCus_HSCode table, keyed by HSCode, as typed fields, and reads, inserts,
' updates or deletes that row through G_objService using SQL text built from the fields.
' lObjStatus records where the data stands: Init for a new or cleared object, LoadFromDataBase
' right after a load or save, and Modify once a value changes. Every property setter except HSCode
' and ObjStatus calls ChangeObjStatus when its value really changes, and that moves
' LoadFromDataBase to Modify. SaveToDB then chooses INSERT, UPDATE or nothing from that status.
' SetService must succeed with a connected service before LoadFromDB, CopyFromDB, SaveToDB or
' Delete run, because each of them goes through G_objService.
Imports System.Math
Imports ADODB
Imports CalvoBex.SysConst

Public Class MTCus_HSCode
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle status that SaveToDB switches on: Init means insert, Modify means update,
    ''' LoadFromDataBase means nothing to write; any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure texts are appended here and nothing in this class resets it, not even ClearData, so
    ''' text from earlier failures stays in front of later ones.
    ''' </summary>
    Private strErrorMsg As String     '错误标准输出

    '===属性值
    '========================
    Private strHSCode As String
    '========================
    Private lValidFlag As Int32
    ''' <summary>
    ''' Each field from here on is one column of the same name and is written in GetInsertSQL and
    ''' GetUpdateSQL in the same order as declared, so a new column must be added to the field list,
    ''' its property, LoadDataFromDB, ClearData and both SQL builders.
    ''' </summary>
    Private strMakingPersonNo As String
    Private dtMakingDate As DateTime
    Private strLastPersonNo As String
    Private dtLastDate As DateTime
    Private strRemberCode As String
    Private strHSMainName As String
    Private strGoodsNameC As String
    Private strGoodsNameE As String
    Private strGoodsDescription As String
    Private strDeclareNotify As String
    Private strDeclareNotifySH As String
    Private strUnitFirst As String
    Private strUnitSecond As String
    Private strCusSupervisionCds As String
    Private strQuarantineCate As String
    ''' <summary>
    ''' Decimal and Int32 fields are read through SB_MyVal and written into SQL unquoted, while
    ''' string fields are quoted through SB_FormatSQLString.
    ''' </summary>
    Private cVatTax As Decimal
    Private cConsumeTax As Decimal
    Private cExpCustomTax As Decimal
    Private cExpRebateTax As Decimal
    Private cImpCustomTax As Decimal
    Private cMFNTax As Decimal
    Private cContractualTax1 As Decimal
    Private strContractualTaxNote1 As String
    Private cContractualTax2 As Decimal
    Private strContractualTaxNote2 As String
    Private cContractualTax3 As Decimal
    Private strContractualTaxNote3 As String
    Private dtCusUpdateDate As DateTime
    Private lHSCodeStatus As Int32
    Private strPostTaxCode As String
    Private strPostName As String
    Private cPostTax As Decimal
    Private strPostModel As String
    Private strPostUnit As String
    Private strHSCodeNote As String
    '===方法

    '初始化本对象
    Public Sub New()

        ' The base constructor runs first, then ClearData leaves a fresh object in Init status
        ' with empty strings, zero numbers and dates of 1900-01-01, so a new object that is only
        ' filled in and saved goes out as an INSERT.
        MyBase.New()

        Call SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports True; on False, G_objService keeps
    ''' whatever it held before, and the caller must not go on to load or save.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '=====属性处理

    Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' Reading this tells a caller whether SaveToDB will insert, update or write nothing.
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)

            ' The setter assigns directly and does not go through ChangeObjStatus, so a caller can
            ' force Modify to get an UPDATE or Init to get an INSERT on the next SaveToDB.
            If lObjStatus = Value Then Return

            lObjStatus = Value

        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '========================
    Property HSCode() As String
        Get
            Return strHSCode
        End Get
        Set(ByVal Value As String)
            ' Setting the key does not call ChangeObjStatus, so the status stays as it was;
            ' GetUpdateSQL's WHERE clause always uses whatever key is current at save time, and
            ' after CopyFromDB a new key here is what the INSERT writes.
            strHSCode = Value
        End Set
    End Property
    '========================
    Property ValidFlag() As Int32
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Int32)

            ' The equality guard keeps a same-value assignment from marking a loaded object dirty:
            ' after a load with ValidFlag 1, assigning 1 again leaves LoadFromDataBase, and
            ' SaveToDB returns True without running any SQL.
            If lValidFlag = Value Then Return

            lValidFlag = Value

            ChangeObjStatus()

        End Set
    End Property

    Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            ' VB string comparison with = treats Nothing and "" as equal, so assigning Nothing
            ' over an empty field counts as no change.
            If strMakingPersonNo = Value Then Return

            strMakingPersonNo = Value

            ChangeObjStatus()

        End Set
    End Property

    Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)

            ' DateTime equality compares the full value including time, so the same day with a
            ' different time of day does count as a change.
            If dtMakingDate = Value Then Return

            dtMakingDate = Value

            ChangeObjStatus()

        End Set
    End Property

    Property LastPersonNo() As String
        Get
            Return strLastPersonNo
        End Get
        Set(ByVal Value As String)

            If strLastPersonNo = Value Then Return

            strLastPersonNo = Value

            ChangeObjStatus()

        End Set
    End Property

    Property LastDate() As DateTime
        Get
            Return dtLastDate
        End Get
        Set(ByVal Value As DateTime)

            If dtLastDate = Value Then Return

            dtLastDate = Value

            ChangeObjStatus()

        End Set
    End Property

    Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)

            If strRemberCode = Value Then Return

            strRemberCode = Value

            ChangeObjStatus()

        End Set
    End Property

    Property HSMainName() As String
        Get
            Return strHSMainName
        End Get
        Set(ByVal Value As String)

            If strHSMainName = Value Then Return

            strHSMainName = Value

            ChangeObjStatus()

        End Set
    End Property

    Property GoodsNameC() As String
        Get
            Return strGoodsNameC
        End Get
        Set(ByVal Value As String)

            If strGoodsNameC = Value Then Return

            strGoodsNameC = Value

            ChangeObjStatus()

        End Set
    End Property

    Property GoodsNameE() As String
        Get
            Return strGoodsNameE
        End Get
        Set(ByVal Value As String)

            If strGoodsNameE = Value Then Return

            strGoodsNameE = Value

            ChangeObjStatus()

        End Set
    End Property

    Property GoodsDescription() As String
        Get
            Return strGoodsDescription
        End Get
        Set(ByVal Value As String)

            If strGoodsDescription = Value Then Return

            strGoodsDescription = Value

            ChangeObjStatus()

        End Set
    End Property

    Property DeclareNotify() As String
        Get
            Return strDeclareNotify
        End Get
        Set(ByVal Value As String)

            If strDeclareNotify = Value Then Return

            strDeclareNotify = Value

            ChangeObjStatus()

        End Set
    End Property

    Property DeclareNotifySH() As String
        Get
            Return strDeclareNotifySH
        End Get
        Set(ByVal Value As String)

            If strDeclareNotifySH = Value Then Return

            strDeclareNotifySH = Value

            ChangeObjStatus()

        End Set
    End Property

    Property UnitFirst() As String
        Get
            Return strUnitFirst
        End Get
        Set(ByVal Value As String)

            If strUnitFirst = Value Then Return

            strUnitFirst = Value

            ChangeObjStatus()

        End Set
    End Property

    Property UnitSecond() As String
        Get
            Return strUnitSecond
        End Get
        Set(ByVal Value As String)

            If strUnitSecond = Value Then Return

            strUnitSecond = Value

            ChangeObjStatus()

        End Set
    End Property

    Property CusSupervisionCds() As String
        Get
            Return strCusSupervisionCds
        End Get
        Set(ByVal Value As String)

            If strCusSupervisionCds = Value Then Return

            strCusSupervisionCds = Value

            ChangeObjStatus()

        End Set
    End Property

    Property QuarantineCate() As String
        Get
            Return strQuarantineCate
        End Get
        Set(ByVal Value As String)

            If strQuarantineCate = Value Then Return

            strQuarantineCate = Value

            ChangeObjStatus()

        End Set
    End Property

    Property VatTax() As Decimal
        Get
            Return cVatTax
        End Get
        Set(ByVal Value As Decimal)

            ' Decimal equality ignores trailing zeros, so 0.13 and 0.130 compare equal and do not
            ' mark the object modified.
            If cVatTax = Value Then Return

            cVatTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ConsumeTax() As Decimal
        Get
            Return cConsumeTax
        End Get
        Set(ByVal Value As Decimal)

            If cConsumeTax = Value Then Return

            cConsumeTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ExpCustomTax() As Decimal
        Get
            Return cExpCustomTax
        End Get
        Set(ByVal Value As Decimal)

            If cExpCustomTax = Value Then Return

            cExpCustomTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ExpRebateTax() As Decimal
        Get
            Return cExpRebateTax
        End Get
        Set(ByVal Value As Decimal)

            If cExpRebateTax = Value Then Return

            cExpRebateTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ImpCustomTax() As Decimal
        Get
            Return cImpCustomTax
        End Get
        Set(ByVal Value As Decimal)

            If cImpCustomTax = Value Then Return

            cImpCustomTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property MFNTax() As Decimal
        Get
            Return cMFNTax
        End Get
        Set(ByVal Value As Decimal)

            If cMFNTax = Value Then Return

            cMFNTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTax1() As Decimal
        Get
            Return cContractualTax1
        End Get
        Set(ByVal Value As Decimal)

            If cContractualTax1 = Value Then Return

            cContractualTax1 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTaxNote1() As String
        Get
            Return strContractualTaxNote1
        End Get
        Set(ByVal Value As String)

            If strContractualTaxNote1 = Value Then Return

            strContractualTaxNote1 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTax2() As Decimal
        Get
            Return cContractualTax2
        End Get
        Set(ByVal Value As Decimal)

            If cContractualTax2 = Value Then Return

            cContractualTax2 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTaxNote2() As String
        Get
            Return strContractualTaxNote2
        End Get
        Set(ByVal Value As String)

            If strContractualTaxNote2 = Value Then Return

            strContractualTaxNote2 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTax3() As Decimal
        Get
            Return cContractualTax3
        End Get
        Set(ByVal Value As Decimal)

            If cContractualTax3 = Value Then Return

            cContractualTax3 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property ContractualTaxNote3() As String
        Get
            Return strContractualTaxNote3
        End Get
        Set(ByVal Value As String)

            If strContractualTaxNote3 = Value Then Return

            strContractualTaxNote3 = Value

            ChangeObjStatus()

        End Set
    End Property

    Property CusUpdateDate() As DateTime
        Get
            Return dtCusUpdateDate
        End Get
        Set(ByVal Value As DateTime)

            If dtCusUpdateDate = Value Then Return

            dtCusUpdateDate = Value

            ChangeObjStatus()

        End Set
    End Property

    Property HSCodeStatus() As Int32
        Get
            ' HSCodeStatus is a plain Int32 column whose values are not checked anywhere in this
            ' class.
            Return lHSCodeStatus
        End Get
        Set(ByVal Value As Int32)

            If lHSCodeStatus = Value Then Return

            lHSCodeStatus = Value

            ChangeObjStatus()

        End Set
    End Property

    Property PostTaxCode() As String
        Get
            Return strPostTaxCode
        End Get
        Set(ByVal Value As String)

            If strPostTaxCode = Value Then Return

            strPostTaxCode = Value

            ChangeObjStatus()

        End Set
    End Property

    Property PostName() As String
        Get
            Return strPostName
        End Get
        Set(ByVal Value As String)

            If strPostName = Value Then Return

            strPostName = Value

            ChangeObjStatus()

        End Set
    End Property

    Property PostTax() As Decimal
        Get
            Return cPostTax
        End Get
        Set(ByVal Value As Decimal)

            If cPostTax = Value Then Return

            cPostTax = Value

            ChangeObjStatus()

        End Set
    End Property

    Property PostModel() As String
        Get
            Return strPostModel
        End Get
        Set(ByVal Value As String)

            If strPostModel = Value Then Return

            strPostModel = Value

            ChangeObjStatus()

        End Set
    End Property

    Property PostUnit() As String
        Get
            Return strPostUnit
        End Get
        Set(ByVal Value As String)

            If strPostUnit = Value Then Return

            strPostUnit = Value

            ChangeObjStatus()

        End Set
    End Property

    Property HSCodeNote() As String
        Get
            Return strHSCodeNote
        End Get
        Set(ByVal Value As String)

            If strHSCodeNote = Value Then Return

            strHSCodeNote = Value

            ChangeObjStatus()

        End Set
    End Property

    '从数据库里加载
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean

        ' Any runtime error from here on jumps to L1, which also clears all fields.
        On Error GoTo L1

        ' With no argument, the key already on the object is reloaded; when both are empty the
        ' function returns False at once without touching the data or the error text.
        If strKey = "" Then strKey = strHSCode

        If strKey = "" Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB fills the fields directly; when it finds no row, control goes to L1,
            ' which wipes the object, including unsaved edits and the HSCode that was asked for.
            If LoadDataFromDB(strKey) Then
                strHSCode = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only a successful read reaches this line, so the loaded values now count as matching the
        ' database.
        lObjStatus = SysObjStatusConstants.LoadFromDataBase

        Exit Function

L1:

        ' ClearData also sets the status back to Init, and ErrorToString() appends the text for
        ' the current Err state to any message set above.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Loads the row and then marks it Init, so the next SaveToDB inserts it as a new row. Example:
    ''' CopyFromDB("A"), then HSCode = "B", then SaveToDB writes an INSERT with key B, because the
    ''' HSCode setter leaves the status at Init.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        If strKey = "" Then strKey = strHSCode

        If strKey = "" Then Return False

        ' When the same key is already loaded and unchanged, the database is not read again; when
        ' the object is in Modify, LoadFromDB rereads the row and discards the edits.
        If strKey = strHSCode And lObjStatus = SysObjStatusConstants.LoadFromDataBase Then
            lObjStatus = SysObjStatusConstants.Init
            Return True
        End If

        ' Any failure comes back from LoadFromDB with the object already cleared and the error
        ' appended.
        If LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.Init
            Return True
        End If

        Return False

    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo L1

        ' The connection is checked on every save, not only when SetService was called.
        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Init leads to GetInsertSQL, Modify to GetUpdateSQL, LoadFromDataBase to no SQL at all,
        ' and Delete or any other value counts as an error.
        Select Case lObjStatus
            Case SysObjStatusConstants.Init
                strSQL = GetInsertSQL()

                ' On success the status becomes LoadFromDataBase, so a second SaveToDB with no
                ' edits in between writes nothing.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.LoadFromDataBase
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If

            Case SysObjStatusConstants.Modify

                strSQL = GetUpdateSQL()

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.LoadFromDataBase
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If

            Case SysObjStatusConstants.LoadFromDataBase
                ' No changes since the last load or save, so success is reported without touching
                ' the database.
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select

        Exit Function

' Unlike LoadFromDB, a failed save leaves the fields and the status as they were, so the caller
' can correct the data and call SaveToDB again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    Public Function Delete(Optional ByVal strKey As String = "") As Boolean

        On Error GoTo L1

        ' strKey defaults to "", so Length is safe here; with no argument, the row of the current
        ' HSCode is deleted.
        If strKey.Length = 0 Then strKey = strHSCode

        ' An empty key returns at once with its own message and does not add ErrorToString() to
        ' it.
        If strKey.Length = 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Dim strSQL As String

        ' The key is passed through SB_FormatSQLString before being placed between quotes, the
        ' same way the load and update statements build their WHERE clauses.
        strSQL = "Delete From MTCus_HSCode Where HSCode =  '" + G_objService.SB_FormatSQLString(strKey) & "'"

        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' After the row is gone the status goes back to Init, so saving this object again
            ' would be an INSERT, not an UPDATE.
            lObjStatus = SysObjStatusConstants.Init
            Delete = True
        Else
            strErrorMsg = "删除数据错误!"
            GoTo L1
        End If

        Delete = True

        ' The fields are emptied even when strKey named a different row from the one this object
        ' holds.
        Call ClearData()

        Exit Function
L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '内部函数
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Any runtime error jumps to L0, which closes the recordset when it is open and returns
        ' False.
        On Error GoTo L0

        Dim rsTemp As ADODB.Recordset

        ' Only the first row returned is read; the key is formatted the same way as in Delete and
        ' GetUpdateSQL.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From MTCus_HSCode Where HSCode =  '" + G_objService.SB_FormatSQLString(strKey) + "'", False)   '缺省查找主键

        ' No matching row returns False with every field left untouched; LoadFromDB then clears
        ' them.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '读取
        '=========================================
        strHSCode = strKey
        ' Numeric columns go through SB_MyVal, strings through SB_MyTrim and dates through
        ' DB_MyDate, each matching its field's type; strHSCode above is taken from the key that
        ' was asked for, not read from the row.
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LastPersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rsTemp.Fields("LastDate").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        strHSMainName = G_objService.SB_MyTrim(rsTemp.Fields("HSMainName").Value)
        strGoodsNameC = G_objService.SB_MyTrim(rsTemp.Fields("GoodsNameC").Value)
        strGoodsNameE = G_objService.SB_MyTrim(rsTemp.Fields("GoodsNameE").Value)
        strGoodsDescription = G_objService.SB_MyTrim(rsTemp.Fields("GoodsDescription").Value)
        strDeclareNotify = G_objService.SB_MyTrim(rsTemp.Fields("DeclareNotify").Value)
        strDeclareNotifySH = G_objService.SB_MyTrim(rsTemp.Fields("DeclareNotifySH").Value)
        strUnitFirst = G_objService.SB_MyTrim(rsTemp.Fields("UnitFirst").Value)
        strUnitSecond = G_objService.SB_MyTrim(rsTemp.Fields("UnitSecond").Value)
        strCusSupervisionCds = G_objService.SB_MyTrim(rsTemp.Fields("CusSupervisionCds").Value)
        strQuarantineCate = G_objService.SB_MyTrim(rsTemp.Fields("QuarantineCate").Value)
        cVatTax = G_objService.SB_MyVal(rsTemp.Fields("VatTax").Value)
        cConsumeTax = G_objService.SB_MyVal(rsTemp.Fields("ConsumeTax").Value)
        cExpCustomTax = G_objService.SB_MyVal(rsTemp.Fields("ExpCustomTax").Value)
        cExpRebateTax = G_objService.SB_MyVal(rsTemp.Fields("ExpRebateTax").Value)
        cImpCustomTax = G_objService.SB_MyVal(rsTemp.Fields("ImpCustomTax").Value)
        cMFNTax = G_objService.SB_MyVal(rsTemp.Fields("MFNTax").Value)
        cContractualTax1 = G_objService.SB_MyVal(rsTemp.Fields("ContractualTax1").Value)
        strContractualTaxNote1 = G_objService.SB_MyTrim(rsTemp.Fields("ContractualTaxNote1").Value)
        cContractualTax2 = G_objService.SB_MyVal(rsTemp.Fields("ContractualTax2").Value)
        strContractualTaxNote2 = G_objService.SB_MyTrim(rsTemp.Fields("ContractualTaxNote2").Value)
        cContractualTax3 = G_objService.SB_MyVal(rsTemp.Fields("ContractualTax3").Value)
        strContractualTaxNote3 = G_objService.SB_MyTrim(rsTemp.Fields("ContractualTaxNote3").Value)
        dtCusUpdateDate = G_objService.DB_MyDate(rsTemp.Fields("CusUpdateDate").Value)
        lHSCodeStatus = G_objService.SB_MyVal(rsTemp.Fields("HSCodeStatus").Value)
        strPostTaxCode = G_objService.SB_MyTrim(rsTemp.Fields("PostTaxCode").Value)
        strPostName = G_objService.SB_MyTrim(rsTemp.Fields("PostName").Value)
        cPostTax = G_objService.SB_MyVal(rsTemp.Fields("PostTax").Value)
        strPostModel = G_objService.SB_MyTrim(rsTemp.Fields("PostModel").Value)
        strPostUnit = G_objService.SB_MyTrim(rsTemp.Fields("PostUnit").Value)
        strHSCodeNote = G_objService.SB_MyTrim(rsTemp.Fields("HSCodeNote").Value)
        '=========================================

        rsTemp.Close()
        Exit Function

L0:
        ' rsTemp is Nothing when the select itself failed, so the close is guarded both by that
        ' and by the state check.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '得到当前更新的SQL
    Private Function GetUpdateSQL() As String

        ' Builds a SET list for all 36 non-key columns and a WHERE clause on the current
        ' strHSCode. Numbers are turned into text by & under the current culture, so with a '.'
        ' decimal separator cVatTax 0.13 becomes VatTax=0.13.
        Dim strSQL As String

        strSQL = "Update MTCus_HSCode Set "

        strSQL = strSQL + "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL + "MakingPersonNo=" & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form; the 1900-01-01 default
        ' from ClearData goes out as '1900-01-01 00:00:00'.
        strSQL = strSQL + "MakingDate=" & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "LastPersonNo=" & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL + "LastDate=" & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "RemberCode=" & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL + "HSMainName=" & "'" & G_objService.SB_FormatSQLString(strHSMainName) & "',"
        strSQL = strSQL + "GoodsNameC=" & "'" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        strSQL = strSQL + "GoodsNameE=" & "'" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        strSQL = strSQL + "GoodsDescription=" & "'" & G_objService.SB_FormatSQLString(strGoodsDescription) & "',"
        strSQL = strSQL + "DeclareNotify=" & "'" & G_objService.SB_FormatSQLString(strDeclareNotify) & "',"
        strSQL = strSQL + "DeclareNotifySH=" & "'" & G_objService.SB_FormatSQLString(strDeclareNotifySH) & "',"
        strSQL = strSQL + "UnitFirst=" & "'" & G_objService.SB_FormatSQLString(strUnitFirst) & "',"
        strSQL = strSQL + "UnitSecond=" & "'" & G_objService.SB_FormatSQLString(strUnitSecond) & "',"
        strSQL = strSQL + "CusSupervisionCds=" & "'" & G_objService.SB_FormatSQLString(strCusSupervisionCds) & "',"
        strSQL = strSQL + "QuarantineCate=" & "'" & G_objService.SB_FormatSQLString(strQuarantineCate) & "',"
        strSQL = strSQL + "VatTax=" & cVatTax & ","
        strSQL = strSQL + "ConsumeTax=" & cConsumeTax & ","
        strSQL = strSQL + "ExpCustomTax=" & cExpCustomTax & ","
        strSQL = strSQL + "ExpRebateTax=" & cExpRebateTax & ","
        strSQL = strSQL + "ImpCustomTax=" & cImpCustomTax & ","
        strSQL = strSQL + "MFNTax=" & cMFNTax & ","
        strSQL = strSQL + "ContractualTax1=" & cContractualTax1 & ","
        strSQL = strSQL + "ContractualTaxNote1=" & "'" & G_objService.SB_FormatSQLString(strContractualTaxNote1) & "',"
        strSQL = strSQL + "ContractualTax2=" & cContractualTax2 & ","
        strSQL = strSQL + "ContractualTaxNote2=" & "'" & G_objService.SB_FormatSQLString(strContractualTaxNote2) & "',"
        strSQL = strSQL + "ContractualTax3=" & cContractualTax3 & ","
        strSQL = strSQL + "ContractualTaxNote3=" & "'" & G_objService.SB_FormatSQLString(strContractualTaxNote3) & "',"
        strSQL = strSQL + "CusUpdateDate=" & "'" & Format(dtCusUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "HSCodeStatus=" & lHSCodeStatus & ","
        strSQL = strSQL + "PostTaxCode=" & "'" & G_objService.SB_FormatSQLString(strPostTaxCode) & "',"
        strSQL = strSQL + "PostName=" & "'" & G_objService.SB_FormatSQLString(strPostName) & "',"
        strSQL = strSQL + "PostTax=" & cPostTax & ","
        strSQL = strSQL + "PostModel=" & "'" & G_objService.SB_FormatSQLString(strPostModel) & "',"
        strSQL = strSQL + "PostUnit=" & "'" & G_objService.SB_FormatSQLString(strPostUnit) & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows straight
        ' after; a column added after it must move the comma.
        strSQL = strSQL + "HSCodeNote=" & "'" & G_objService.SB_FormatSQLString(strHSCodeNote) & "'"

        '条件
        strSQL = strSQL & " Where HSCode =  '" + G_objService.SB_FormatSQLString(strHSCode) & "'"

        Return strSQL

    End Function

    '得到当前插入的SQL
    Private Function GetInsertSQL() As String

        ' The column list and the value list below must stay the same length and in the same
        ' order, 37 entries each with HSCode first, because values are matched to columns only by
        ' position.
        Dim strSQL As String

        strSQL = "Insert Into MTCus_HSCode ("
        strSQL = strSQL + "HSCode,"
        strSQL = strSQL + "ValidFlag,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "MakingDate,"
        strSQL = strSQL + "LastPersonNo,"
        strSQL = strSQL + "LastDate,"
        strSQL = strSQL + "RemberCode,"
        strSQL = strSQL + "HSMainName,"
        strSQL = strSQL + "GoodsNameC,"
        strSQL = strSQL + "GoodsNameE,"
        strSQL = strSQL + "GoodsDescription,"
        strSQL = strSQL + "DeclareNotify,"
        strSQL = strSQL + "DeclareNotifySH,"
        strSQL = strSQL + "UnitFirst,"
        strSQL = strSQL + "UnitSecond,"
        strSQL = strSQL + "CusSupervisionCds,"
        strSQL = strSQL + "QuarantineCate,"
        strSQL = strSQL + "VatTax,"
        strSQL = strSQL + "ConsumeTax,"
        strSQL = strSQL + "ExpCustomTax,"
        strSQL = strSQL + "ExpRebateTax,"
        strSQL = strSQL + "ImpCustomTax,"
        strSQL = strSQL + "MFNTax,"
        strSQL = strSQL + "ContractualTax1,"
        strSQL = strSQL + "ContractualTaxNote1,"
        strSQL = strSQL + "ContractualTax2,"
        strSQL = strSQL + "ContractualTaxNote2,"
        strSQL = strSQL + "ContractualTax3,"
        strSQL = strSQL + "ContractualTaxNote3,"
        strSQL = strSQL + "CusUpdateDate,"
        strSQL = strSQL + "HSCodeStatus,"
        strSQL = strSQL + "PostTaxCode,"
        strSQL = strSQL + "PostName,"
        strSQL = strSQL + "PostTax,"
        strSQL = strSQL + "PostModel,"
        strSQL = strSQL + "PostUnit,"
        strSQL = strSQL + "HSCodeNote"
        ' From here the values follow in the column order above: strings quoted through
        ' SB_FormatSQLString, dates formatted as text, numbers unquoted.
        strSQL = strSQL + ") Values("


        ' The key is part of the INSERT but not of the UPDATE's SET list, which names the row only
        ' in its WHERE clause.
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strHSCode) & "',"
        ' The leading "" & makes the line a string concatenation, so the Int32 is appended as
        ' plain digits with no quotes.
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strHSMainName) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strGoodsDescription) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strDeclareNotify) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strDeclareNotifySH) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strUnitFirst) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strUnitSecond) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCusSupervisionCds) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strQuarantineCate) & "',"
        strSQL = strSQL & "" & cVatTax & ","
        strSQL = strSQL & "" & cConsumeTax & ","
        strSQL = strSQL & "" & cExpCustomTax & ","
        strSQL = strSQL & "" & cExpRebateTax & ","
        strSQL = strSQL & "" & cImpCustomTax & ","
        strSQL = strSQL & "" & cMFNTax & ","
        strSQL = strSQL & "" & cContractualTax1 & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strContractualTaxNote1) & "',"
        strSQL = strSQL & "" & cContractualTax2 & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strContractualTaxNote2) & "',"
        strSQL = strSQL & "" & cContractualTax3 & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strContractualTaxNote3) & "',"
        strSQL = strSQL & "'" & Format(dtCusUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & lHSCodeStatus & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPostTaxCode) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPostName) & "',"
        strSQL = strSQL & "" & cPostTax & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPostModel) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPostUnit) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strHSCodeNote) & "'"

        ' Closes the value list; the statement is run by SaveToDB through DB_ExecUpdateSQL.
        strSQL = strSQL & ")"

        Return strSQL

    End Function

    '清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Sets the status back to Init first, so any object that has been cleared, whether after a
        ' failed load, a delete or construction, will INSERT on its next save.
        lObjStatus = SysObjStatusConstants.Init  '设置为初始值

        strHSCode = ""
        lValidFlag = 0
        strMakingPersonNo = ""
        ' Date fields are reset to 1900-01-01 rather than left at DateTime.MinValue, and this is
        ' the value an unset date writes through both SQL builders.
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strRemberCode = ""
        strHSMainName = ""
        strGoodsNameC = ""
        strGoodsNameE = ""
        strGoodsDescription = ""
        strDeclareNotify = ""
        strDeclareNotifySH = ""
        strUnitFirst = ""
        strUnitSecond = ""
        strCusSupervisionCds = ""
        strQuarantineCate = ""
        ' Tax fields return to zero, which GetInsertSQL writes as 0.
        cVatTax = 0.0
        cConsumeTax = 0.0
        cExpCustomTax = 0.0
        cExpRebateTax = 0.0
        cImpCustomTax = 0.0
        cMFNTax = 0.0
        cContractualTax1 = 0.0
        strContractualTaxNote1 = ""
        cContractualTax2 = 0.0
        strContractualTaxNote2 = ""
        cContractualTax3 = 0.0
        strContractualTaxNote3 = ""
        dtCusUpdateDate = CDate("1900-01-01")
        lHSCodeStatus = 0
        strPostTaxCode = ""
        strPostName = ""
        cPostTax = 0.0
        strPostModel = ""
        strPostUnit = ""
        strHSCodeNote = ""

    End Sub

    ''' <summary>
    ''' Called only from the constructor, so a new object starts in exactly the state ClearData
    ''' leaves.
    ''' </summary>
    Private Sub SetDefaultNew()
        '初始化
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only LoadFromDataBase changes here, to Modify. Init stays Init so an edited new object still
    ''' inserts, Modify stays Modify, and Delete is left alone, which SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.Init
            Case SysObjStatusConstants.Modify
            Case SysObjStatusConstants.LoadFromDataBase
                lObjStatus = SysObjStatusConstants.Modify
            Case SysObjStatusConstants.Delete
        End Select

    End Sub

End Class
