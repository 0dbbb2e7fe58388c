''' <summary>
''' Holds one row of the B2CMTPrcFeeGrp table as typed fields and moves it to and from the database
''' through the service in G_objService, which SetService must set to a connected server before any
''' load, save or delete. A status field drives persistence: ClearData and a successful Delete leave
''' it New, a successful LoadFromDB sets Browse, and every setter except the key's turns Browse into
''' Modified through ChangeObjStatus. SaveToDB reads that status to choose between an INSERT built
''' by GetInsertSQL, an UPDATE built by GetUpdateSQL, or no write at all. The load, save and delete
''' methods report database failures as a False return with text added to ErrorMessage.
''' </summary>
Public Class B2CMTPrcFeeGrp
    Inherits CalvoBex.SysBaseCargo   '   使用继承

    '-------------- Constants ----------------------------------------

    '-------------- Members ------------------------------------------

    '--------------- constructors ------------------------------------
    Sub New()
        ' The base class is constructed first, then the fields get their defaults.
        MyBase.New()
        ' SetDefaultNew only calls ClearData, so a fresh object has status New, an empty key,
        ' ValidFlag 1 and FeeByType and QtyByType -1, and a SaveToDB on it would insert.
        SetDefaultNew()
    End Sub

    '----------------- Property --------------------------------------
    '   当前对象状态
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    '   错误信息
    Private strErrorMsg As String

    '   序号
    Private strPrcFeeGrpNo As String
    '   中文名称
    Private strPrcFeeGrpNameC As String
    '   英文名称
    Private strPrcFeeGrpNameE As String
    '   有效标志,0-无效,1-有效,默认为1
    Private lValidFlag As Integer
    '   简单说明
    Private strRemberCode As String
    '   制单日期
    Private dtMakingDate As Date
    '   制单人
    Private strMakingPersonNo As String
    '   停用标志(0-在用,1-停用), 默认为:0
    Private lDeleteFlag As Integer
    '   级次号
    Private lSubLevel As Integer
    '   父号
    Private strFatherNo As String
    '   详细说明
    Private strNote As String
    '   标准编号
    Private strStandarCode As String
    '   分类编号
    Private strClassNo As String
    '   部门编号，缺省为系统部门编号
    Private strDepartmentNo As String
    '   栏位编号，不同分类下栏位不重复；
    Private strSectionNo As String
    '   计算方式
    Private strFeeRule As String
    '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
    Private lFeeByType As Integer
    '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
    Private cQtyByType As Decimal
    '   是否包含赠品的费用，0：不包括；1包括。
    Private lIsIncludeGift As Integer
    '   是否包含包装的费用，0：不包括；1包括。
    Private lIsPckFee As Integer
    '   每票的基本费用：例如分拣费
    Private cPerBillFee As Decimal

    '----------------- Set/Get Property ------------------------------

    '   设置当前使用的服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a server whose connection is already open is accepted; on False the previously
        ' stored service stays in place and the database methods keep using it.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '   当前对象状态

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here bypasses ChangeObjStatus, so a caller can force Browse to
            ' make SaveToDB skip writing, or New to make it insert.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    '   错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '   序号

    Public Property PrcFeeGrpNo() As String
        Get
            Return strPrcFeeGrpNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters, changing the key does not call ChangeObjStatus, so editing
            ' only the key of a browsed record leaves it in Browse and SaveToDB writes nothing.
            strPrcFeeGrpNo = Value
        End Set
    End Property

    '   中文名称
    Public Property PrcFeeGrpNameC() As String
        Get
            Return strPrcFeeGrpNameC
        End Get
        Set(ByVal Value As String)
            ' Each setter returns early on an equal value, so assigning the same data again does
            ' not mark a browsed record as Modified.
            If strPrcFeeGrpNameC = Value Then Return
            strPrcFeeGrpNameC = Value
            ChangeObjStatus()
        End Set
    End Property

    '   英文名称
    Public Property PrcFeeGrpNameE() As String
        Get
            Return strPrcFeeGrpNameE
        End Get
        Set(ByVal Value As String)
            If strPrcFeeGrpNameE = Value Then Return
            strPrcFeeGrpNameE = Value
            ChangeObjStatus()
        End Set
    End Property

    '   有效标志,0-无效,1-有效,默认为1
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Return
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    '   简单说明
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Return
            strRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property

    '   制单日期
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    '   制单人
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '   停用标志(0-在用,1-停用), 默认为:0
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Return
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    '   级次号
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Return
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    '   父号
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Return
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '   详细说明
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Return
            strNote = Value
            ChangeObjStatus()
        End Set
    End Property

    '   标准编号
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Return
            strStandarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    '   分类编号
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Return
            strClassNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '   部门编号，缺省为系统部门编号
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Return
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '   栏位编号，不同分类下栏位不重复；
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Return
            strSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property

    '   计算方式
    Public Property FeeRule() As String
        Get
            Return strFeeRule
        End Get
        Set(ByVal Value As String)
            If strFeeRule = Value Then Return
            strFeeRule = Value
            ChangeObjStatus()
        End Set
    End Property

    '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
    Public Property FeeByType() As Integer
        Get
            Return lFeeByType
        End Get
        Set(ByVal Value As Integer)
            If lFeeByType = Value Then Return
            lFeeByType = Value
            ChangeObjStatus()
        End Set
    End Property

    '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
    Public Property QtyByType() As Decimal
        Get
            Return cQtyByType
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so setting 1.00 when 1.0 is held counts as equal and
            ' leaves the status alone.
            If cQtyByType = Value Then Return
            cQtyByType = Value
            ChangeObjStatus()
        End Set
    End Property

    '   是否包含赠品的费用，0：不包括；1包括。
    Public Property IsIncludeGift() As Integer
        Get
            Return lIsIncludeGift
        End Get
        Set(ByVal Value As Integer)
            If lIsIncludeGift = Value Then Return
            lIsIncludeGift = Value
            ChangeObjStatus()
        End Set
    End Property

    '   是否包含包装的费用，0：不包括；1包括。
    Public Property IsPckFee() As Integer
        Get
            Return lIsPckFee
        End Get
        Set(ByVal Value As Integer)
            If lIsPckFee = Value Then Return
            lIsPckFee = Value
            ChangeObjStatus()
        End Set
    End Property

    '   每票的基本费用：例如分拣费
    Public Property PerBillFee() As Decimal
        Get
            Return cPerBillFee
        End Get
        Set(ByVal Value As Decimal)
            If cPerBillFee = Value Then Return
            cPerBillFee = Value
            ChangeObjStatus()
        End Set
    End Property

    '----------------- Method Operation ------------------------------
    '   加载数据
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which wipes the object through ClearData.
        On Error GoTo L1

        ' 检查缺省值
        If strKey = "" Then
            ' An empty argument reloads the record whose key is already held, e.g. after
            ' LoadFromDB("001") a later LoadFromDB() queries 001 again.
            strKey = strPrcFeeGrpNo
        End If

        If strKey = "" Then
            ' With no key at all the call fails without touching the fields, the status or
            ' ErrorMessage.
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' 加载记录
            If LoadDataFromDB(strKey) Then
                strPrcFeeGrpNo = strKey
                LoadFromDB = True
            Else
                ' A missing row takes the same path as an error, so after a failed load the object
                ' is back in New status with default values and an empty key.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Browse marks the fields as matching the stored row; the first setter change moves it to
        ' Modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse
        Return LoadFromDB
L1:
        ClearData()
        ' The runtime error description is appended after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '   复制数据
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        ' 检查缺省值
        If strKey = "" Then
            strKey = strPrcFeeGrpNo
        End If

        If strKey = "" Then
            Return False
        ElseIf strKey = strPrcFeeGrpNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew
            Return True
        Else
            ' LoadFromDB clears the fields when it fails, so a failed copy also leaves the object
            ' empty and New.
            If LoadFromDB(strKey) Then
                ' The copy keeps the source key, so the key must be changed or emptied before
                ' SaveToDB, otherwise the insert stops at CheckKeyExist with the already-exists
                ' message.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew
                Return True
            Else
                Return False
            End If
        End If

    End Function

    '   保存数据
    Public Function SaveToDB() As Boolean
        ' Errors here jump to L1, which keeps the fields and status, unlike the handler in
        ' LoadFromDB.
        On Error GoTo L1

        SaveToDB = False

        If G_objService.DB_IsConnect Then
            ' The status decides the write: New inserts, Modified updates, Browse succeeds without
            ' touching the database, and any other value, such as SysStatusNull, fails with a
            ' status message.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew
                    ' Reading Length assumes the key is a string rather than Nothing; ClearData
                    ' sets it to an empty string.
                    If strPrcFeeGrpNo.Length = 0 Then
                        ' A new record with no key gets one from SB_GetNextIndex, using the two
                        ' field names MT_GetMaintainFieldName returns; the generated key is stored
                        ' in the field before the existence check.
                        strPrcFeeGrpNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(24, 0), G_objService.MT_GetMaintainFieldName(24, 1), "", "001")
                    End If

                    ' A key that already exists is refused before any SQL runs, and the status
                    ' stays New so the caller can change the key and retry.
                    If CheckKeyExist(strPrcFeeGrpNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return SaveToDB
                    End If

                    '   分类编号
                    If strClassNo.Length = 0 Then
                        ' An empty ClassNo is filled from the string LG_GetParaStr(106) returns,
                        ' and that value stays in the field even if the insert then fails.
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    Dim strNewSQL As String
                    strNewSQL = GetInsertSQL()

                    If G_objService.DB_ExecUpdateSQL(strNewSQL, False) Then
                        ' Only a successful write moves the status to Browse; on failure it stays
                        ' New so the save can be repeated.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified
                    Dim strNewSQL As String
                    ' The update writes every column except the key from the current fields, not
                    ' only the changed ones.
                    strNewSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strNewSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse
                    ' Nothing has changed since the last load or save, so there is nothing to
                    ' write and the call still reports success.
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return SaveToDB
L1:
        ' A failed save does not clear the fields or change the status, so the caller's edits
        ' survive for a retry.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '   删除记录
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        ' An empty argument deletes the record whose key is held.
        If strKey = "" Then
            strKey = strPrcFeeGrpNo
        End If

        ' A missing key is reported with its own message and no database call.
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strDeleteSQL As String
            ' Rows are chosen by an exact match on PrcFeeGrpNo, with the key passed through
            ' SB_FormatSQLString before being quoted.
            strDeleteSQL = "Delete From B2CMTPrcFeeGrp Where PrcFeeGrpNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strDeleteSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew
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

        ' ClearData runs after every successful delete, even when strKey named a different record
        ' than the one held, so the current fields are reset in all cases.
        ClearData()
        Return Delete
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '------------Other Private or Friend Function ------------------

    '   从数据库加载数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim rcdData As ADODB.Recordset
        ' The row is read by column name below, so column order in the table does not matter, but
        ' a missing column raises an error that is handled at L0.
        rcdData = G_objService.DB_ExecSelectSQL("Select * From B2CMTPrcFeeGrp Where PrcFeeGrpNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' No matching row is not treated as an error: the recordset is closed and False returned
        ' without adding to ErrorMessage.
        If rcdData.EOF Then
            LoadDataFromDB = False
            rcdData.Close()
            Exit Function
        End If

        ' The key is taken from the argument rather than the row; text columns pass through
        ' SB_MyTrim, numeric ones through SB_MyVal and the date through DB_MyDate before being
        ' stored.
        LoadDataFromDB = True

        '   序号
        strPrcFeeGrpNo = strKey

        '   中文名称
        strPrcFeeGrpNameC = G_objService.SB_MyTrim(rcdData.Fields("PrcFeeGrpNameC").Value)

        '   英文名称
        strPrcFeeGrpNameE = G_objService.SB_MyTrim(rcdData.Fields("PrcFeeGrpNameE").Value)

        '   有效标志,0-无效,1-有效,默认为1
        lValidFlag = G_objService.SB_MyVal(rcdData.Fields("ValidFlag").Value)

        '   简单说明
        strRemberCode = G_objService.SB_MyTrim(rcdData.Fields("RemberCode").Value)

        '   制单日期
        dtMakingDate = G_objService.DB_MyDate(rcdData.Fields("MakingDate").Value)

        '   制单人
        strMakingPersonNo = G_objService.SB_MyTrim(rcdData.Fields("MakingPersonNo").Value)

        '   停用标志(0-在用,1-停用), 默认为:0
        lDeleteFlag = G_objService.SB_MyVal(rcdData.Fields("DeleteFlag").Value)

        '   级次号
        lSubLevel = G_objService.SB_MyVal(rcdData.Fields("SubLevel").Value)

        '   父号
        strFatherNo = G_objService.SB_MyTrim(rcdData.Fields("FatherNo").Value)

        '   详细说明
        strNote = G_objService.SB_MyTrim(rcdData.Fields("Note").Value)

        '   标准编号
        strStandarCode = G_objService.SB_MyTrim(rcdData.Fields("StandarCode").Value)

        '   分类编号
        strClassNo = G_objService.SB_MyTrim(rcdData.Fields("ClassNo").Value)

        '   部门编号，缺省为系统部门编号
        strDepartmentNo = G_objService.SB_MyTrim(rcdData.Fields("DepartmentNo").Value)

        '   栏位编号，不同分类下栏位不重复；
        strSectionNo = G_objService.SB_MyTrim(rcdData.Fields("SectionNo").Value)

        '   计算方式
        strFeeRule = G_objService.SB_MyTrim(rcdData.Fields("FeeRule").Value)

        '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
        lFeeByType = G_objService.SB_MyVal(rcdData.Fields("FeeByType").Value)

        '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
        cQtyByType = G_objService.SB_MyVal(rcdData.Fields("QtyByType").Value)

        '   是否包含赠品的费用，0：不包括；1包括。
        lIsIncludeGift = G_objService.SB_MyVal(rcdData.Fields("IsIncludeGift").Value)

        '   是否包含包装的费用，0：不包括；1包括。
        lIsPckFee = G_objService.SB_MyVal(rcdData.Fields("IsPckFee").Value)

        '   每票的基本费用：例如分拣费
        cPerBillFee = G_objService.SB_MyVal(rcdData.Fields("PerBillFee").Value)

        ' The recordset is closed only after every field has been copied out.
        rcdData.Close()
        Return LoadDataFromDB
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '   获取更新SQL(可移动到具体业务中)
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds one UPDATE over all twenty non-key columns; string and date values are quoted,
        ' numeric values are concatenated bare.
        strSQL = "Update B2CMTPrcFeeGrp Set "
        '   中文名称
        strSQL = strSQL & "PrcFeeGrpNameC='" & G_objService.SB_FormatSQLString(strPrcFeeGrpNameC) & "',"
        '   英文名称
        strSQL = strSQL & "PrcFeeGrpNameE='" & G_objService.SB_FormatSQLString(strPrcFeeGrpNameE) & "',"
        '   有效标志,0-无效,1-有效,默认为1
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        '   简单说明
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        '   制单日期
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   制单人
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '   停用标志(0-在用,1-停用), 默认为:0
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        '   级次号
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        '   父号
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        '   详细说明
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        '   标准编号
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        '   分类编号
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        '   部门编号，缺省为系统部门编号
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        '   栏位编号，不同分类下栏位不重复；
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        '   计算方式
        strSQL = strSQL & "FeeRule='" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
        strSQL = strSQL & "FeeByType=" & lFeeByType & ","
        '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
        strSQL = strSQL & "QtyByType=" & cQtyByType & ","
        '   是否包含赠品的费用，0：不包括；1包括。
        strSQL = strSQL & "IsIncludeGift=" & lIsIncludeGift & ","
        '   是否包含包装的费用，0：不包括；1包括。
        strSQL = strSQL & "IsPckFee=" & lIsPckFee & ","
        '   每票的基本费用：例如分拣费
        strSQL = strSQL & "PerBillFee=" & cPerBillFee & ""
        ' The row is found by the key currently held, e.g. for key 001 the statement ends with
        ' Where PrcFeeGrpNo='001', so changing PrcFeeGrpNo before an update targets a different
        ' row.
        strSQL = strSQL & " Where PrcFeeGrpNo='" & G_objService.SB_FormatSQLString(strPrcFeeGrpNo) & "'"

        Return strSQL
    End Function

    '   获取新增SQL(可移动到具体业务中)
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list are paired by position, so both must keep the same
        ' 21 entries in the same order.
        strSQL = "Insert Into B2CMTPrcFeeGrp ("
        '   序号
        strSQL = strSQL & "PrcFeeGrpNo,"
        '   中文名称
        strSQL = strSQL & "PrcFeeGrpNameC,"
        '   英文名称
        strSQL = strSQL & "PrcFeeGrpNameE,"
        '   有效标志,0-无效,1-有效,默认为1
        strSQL = strSQL & "ValidFlag,"
        '   简单说明
        strSQL = strSQL & "RemberCode,"
        '   制单日期
        strSQL = strSQL & "MakingDate,"
        '   制单人
        strSQL = strSQL & "MakingPersonNo,"
        '   停用标志(0-在用,1-停用), 默认为:0
        strSQL = strSQL & "DeleteFlag,"
        '   级次号
        strSQL = strSQL & "SubLevel,"
        '   父号
        strSQL = strSQL & "FatherNo,"
        '   详细说明
        strSQL = strSQL & "Note,"
        '   标准编号
        strSQL = strSQL & "StandarCode,"
        '   分类编号
        strSQL = strSQL & "ClassNo,"
        '   部门编号，缺省为系统部门编号
        strSQL = strSQL & "DepartmentNo,"
        '   栏位编号，不同分类下栏位不重复；
        strSQL = strSQL & "SectionNo,"
        '   计算方式
        strSQL = strSQL & "FeeRule,"
        '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
        strSQL = strSQL & "FeeByType,"
        '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
        strSQL = strSQL & "QtyByType,"
        '   是否包含赠品的费用，0：不包括；1包括。
        strSQL = strSQL & "IsIncludeGift,"
        '   是否包含包装的费用，0：不包括；1包括。
        strSQL = strSQL & "IsPckFee,"
        '   每票的基本费用：例如分拣费
        strSQL = strSQL & "PerBillFee"
        ' Values follow in the same order as the column list above, the key first and PerBillFee
        ' last.
        strSQL = strSQL & ") Values("
        '   序号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcFeeGrpNo) & "',"
        '   中文名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcFeeGrpNameC) & "',"
        '   英文名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcFeeGrpNameE) & "',"
        '   有效标志,0-无效,1-有效,默认为1
        strSQL = strSQL & lValidFlag & ","
        '   简单说明
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        '   制单日期
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   制单人
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '   停用标志(0-在用,1-停用), 默认为:0
        strSQL = strSQL & lDeleteFlag & ","
        '   级次号
        strSQL = strSQL & lSubLevel & ","
        '   父号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        '   详细说明
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        '   标准编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        '   分类编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        '   部门编号，缺省为系统部门编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        '   栏位编号，不同分类下栏位不重复；
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        '   计算方式
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        '   记费方式 1：按数量；2：按重量；3：按体积；4：按票数
        strSQL = strSQL & lFeeByType & ","
        '   按数量、重量、体积计价的计量单位的数量，默认为-1：表示全部
        strSQL = strSQL & cQtyByType & ","
        '   是否包含赠品的费用，0：不包括；1包括。
        strSQL = strSQL & lIsIncludeGift & ","
        '   是否包含包装的费用，0：不包括；1包括。
        strSQL = strSQL & lIsPckFee & ","
        '   每票的基本费用：例如分拣费
        strSQL = strSQL & cPerBillFee & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' ClearData always leaves status New, so a following SaveToDB inserts.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew
        ' 以下属性在一般情况下不能清空
        strPrcFeeGrpNo = ""
        strPrcFeeGrpNameC = ""
        strPrcFeeGrpNameE = ""
        ' ValidFlag starts at 1 and DeleteFlag at 0, the defaults stated on the fields.
        lValidFlag = 1
        strRemberCode = ""
        ' The string becomes the Date 1 January 1900, which an insert then writes as 1900-01-01
        ' 00:00:00.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lDeleteFlag = 0
        lSubLevel = 0
        strFatherNo = ""
        strNote = ""
        strStandarCode = ""
        strClassNo = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strFeeRule = ""
        ' FeeByType starts at -1, which is not one of the codes 1 to 4; QtyByType -1 is the value
        ' described as meaning all.
        lFeeByType = -1
        cQtyByType = -1
        lIsIncludeGift = 0
        lIsPckFee = 0
        cPerBillFee = 0
    End Sub

    Private Sub SetDefaultNew()
        ' Defaults come entirely from ClearData, so changing a default there also changes what the
        ' constructor produces.
        ClearData()

        ' 默认设置
    End Sub

    '   状态转换:
    '   1)编辑状态下:通过编辑更新(客户说.修改得)状态修改为 Modified
    '   2)浏览状态下:通过编辑更新状态修改为 New
    '                新增/更新状态下可直接保存.
    Private Sub ChangeObjStatus()
        ' Only Browse changes: the first edit after a load or save moves it to Modified so
        ' SaveToDB issues an UPDATE, while New stays New so edits to an unsaved record still
        ' insert, and Modified and Null are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusNew

            Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

            Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusBrowse
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysStatusModified

            Case CalvoBex.SysConst.SysObjStatusConstants.SysStatusNull

        End Select
    End Sub

    '   检查关键字是否存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rcdData As ADODB.Recordset
        ' Only the key column is selected, since just the presence of a row matters; a query
        ' failure here surfaces in the On Error handler of SaveToDB, its caller.
        rcdData = G_objService.DB_ExecSelectSQL("Select PrcFeeGrpNo From B2CMTPrcFeeGrp Where PrcFeeGrpNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        ' EOF means no row holds the key, so an insert may go ahead.
        If rcdData.EOF Then
            rcdData.Close()
            Return False
        End If

        rcdData.Close()
        Return True
    End Function

End Class
