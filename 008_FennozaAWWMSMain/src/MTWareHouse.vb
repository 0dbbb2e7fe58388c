' Maps one row of the MTWareHouse table onto an object, using the text WareHouseNo as the key,
' with one property per column and a status that decides what SaveToDB sends. LoadFromDB reads a
' row through LoadDataFromDB and marks the object SaveAndReady. Most property setters then move it
' from SaveAndReady to Modified through ChangeObjStatus. SaveToDB runs the statement from
' GetInsertSQL for AddNew or from GetUpdateSQL for Modified, and returns the object to
' SaveAndReady. ClearData and Delete put the object back into a blank AddNew state, while
' CopyFromDB turns a loaded row into an unsaved copy whose number SaveToDB generates. All database
' work goes through G_objService, which SetService sets only while it is connected.
Option Explicit On

Imports ADODB
Imports CalvoBex
Public Class MTWareHouse
    Inherits SysBaseCargo
    '-------------------------------------------------------------------------------
    'MTWareHouse                库房主文件
    '-------------------------------------------------------------------------------
    '此类由程序生成,用来实现对数据库表MTWareHouse及其操作的封装
    '-------------------------------------------------------------------------------
    '---------------------------------------------------------------------------
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text of the last failure from LoadFromDB, SaveToDB or Delete. Each of them clears it on
    ''' entry, and its handler appends a fixed message plus the runtime error text. ClearData leaves
    ''' it alone, so the message survives the reset that follows a failed load.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Leaves the object blank with status AddNew through SetDefaultNew. G_objService must still be
    ''' provided, for example through SetService, before any load or save.
    ''' </summary>
    Public Sub New()
        '构造函数
        MyBase.New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a live connection. Otherwise it returns
    ''' False and keeps whatever service was set before, so later calls still use that earlier
    ''' service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Status that SaveToDB branches on: AddNew inserts, Modified updates, SaveAndReady writes
    ''' nothing, and anything else fails. The setter assigns any value with no checks, so setting
    ''' Modified forces an update and setting SaveAndReady makes the next save skip the database.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        '获取或设置对象状态
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then

                lObjStatus = Value
            End If
        End Set
    End Property
    '属性定义
    Public ReadOnly Property ErrorMessage() As String
        '获取最后一条错误消息
        Get
            Return strErrorMsg
        End Get
    End Property
    Private strWareHouseNo As String        '库房编号
    ''' <summary>
    ''' Key of the row. The setter does not call ChangeObjStatus, yet GetUpdateSQL puts this value
    ''' in its Where clause. Changing it on a Modified object therefore makes the next update target
    ''' the row with the new number. If it is left empty on an AddNew object, SaveToDB generates it.
    ''' </summary>
    Public Property WareHouseNo() As String       '库房编号
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)

            strWareHouseNo = Value
        End Set
    End Property

    Private strWareHouseNameC As String        '名称(中文)
    ''' <summary>
    ''' Setter pattern shared by the properties below: only a real change calls ChangeObjStatus. VB
    ''' string comparison treats Nothing as equal to an empty string, so setting Nothing over ""
    ''' leaves the status unchanged.
    ''' </summary>
    Public Property WareHouseNameC() As String       '名称(中文)
        Get
            Return strWareHouseNameC
        End Get
        Set(ByVal Value As String)
            If strWareHouseNameC <> Value Then
                strWareHouseNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cWareHouseType As Decimal        '库房类型
    ''' <summary>
    ''' Exposed as text over a Decimal field. The getter turns the number into text, and the setter
    ''' converts the incoming text for both the comparison and the store, so the text must be
    ''' numeric. Setting "007" when the field holds 7 compares equal and leaves the status alone,
    ''' while non-numeric text raises a cast error.
    ''' </summary>
    Public Property WareHouseType() As String       '库房类型
        Get
            Return cWareHouseType
        End Get
        Set(ByVal Value As String)
            If cWareHouseType <> Value Then
                cWareHouseType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cTotalArea As Decimal        '库房总面积
    ''' <summary>
    ''' Uses the same numeric-text conversion as WareHouseType, and so do StandardHei, StandardRow,
    ''' StandardCol and StandardFloor below.
    ''' </summary>
    Public Property TotalArea() As String       '库房总面积
        Get
            Return cTotalArea
        End Get
        Set(ByVal Value As String)
            If cTotalArea <> Value Then
                cTotalArea = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardHei As Decimal        '标准高度
    Public Property StandardHei() As String       '标准高度
        Get
            Return cStandardHei
        End Get
        Set(ByVal Value As String)
            If cStandardHei <> Value Then
                cStandardHei = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardRow As Decimal        '标准排数
    Public Property StandardRow() As String       '标准排数
        Get
            Return cStandardRow
        End Get
        Set(ByVal Value As String)
            If cStandardRow <> Value Then
                cStandardRow = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardCol As Decimal        '标准列数
    Public Property StandardCol() As String       '标准列数
        Get
            Return cStandardCol
        End Get
        Set(ByVal Value As String)
            If cStandardCol <> Value Then
                cStandardCol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardFloor As Decimal        '标准层数
    Public Property StandardFloor() As String       '标准层数
        Get
            Return cStandardFloor
        End Get
        Set(ByVal Value As String)
            If cStandardFloor <> Value Then
                cStandardFloor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strWareHouseNameE As String        '名称(英文)
    Public Property WareHouseNameE() As String       '名称(英文)
        Get
            Return strWareHouseNameE
        End Get
        Set(ByVal Value As String)
            If strWareHouseNameE <> Value Then
                strWareHouseNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strRemberCode As String        '助记代码
    Public Property RemberCode() As String       '助记代码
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

    Private lValidFlag As Integer      '有效标志
    ''' <summary>
    ''' Kept as an Integer, and both GetInsertSQL and GetUpdateSQL write it unquoted.
    ''' </summary>
    Public Property ValidFlag() As Integer     '有效标志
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

    Private lDeleteFlag As Integer      '删除状态
    ''' <summary>
    ''' Only a stored column: Delete removes the row with a Delete statement and never reads or sets
    ''' this flag.
    ''' </summary>
    Public Property DeleteFlag() As Integer     '删除状态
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

    Private strNote As String        '备注
    Public Property Note() As String       '备注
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

    Private lSubLevel As Integer      '层级
    Public Property SubLevel() As Integer     '层级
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

    Private strFatherNo As String        '父编号
    Public Property FatherNo() As String       '父编号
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

    Private strStandarCode As String        '国标代码
    Public Property StandarCode() As String       '国标代码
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

    Private strClassNo As String        '分类
    Public Property ClassNo() As String       '分类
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

    Private strPicPath1 As String        '图片路径1
    Public Property PicPath1() As String       '图片路径1
        Get
            Return strPicPath1
        End Get
        Set(ByVal Value As String)
            If strPicPath1 <> Value Then
                strPicPath1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strPicPath2 As String        '图片路径2
    Public Property PicPath2() As String       '图片路径2
        Get
            Return strPicPath2
        End Get
        Set(ByVal Value As String)
            If strPicPath2 <> Value Then
                strPicPath2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strMakingPersonNo As String        '制单人
    Public Property MakingPersonNo() As String       '制单人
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

    Private dtMakingDate As Date        '制单日期
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and both SQL builders write it as quoted text in
    ''' yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Public Property MakingDate() As Date       '制单日期
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strDepartmentNo As String        '制单部门
    Public Property DepartmentNo() As String       '制单部门
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strSectionNo As String        '制单组别
    Public Property SectionNo() As String       '制单组别
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardQty As Decimal        '标准数量
    ''' <summary>
    ''' From here on the numeric columns are also typed Decimal in the property, so their setters do
    ''' no text conversion.
    ''' </summary>
    Public Property StandardQty() As Decimal       '标准数量
        Get
            Return cStandardQty
        End Get
        Set(ByVal Value As Decimal)
            If cStandardQty <> Value Then
                cStandardQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardArea As Decimal        '标准面积
    Public Property StandardArea() As Decimal       '标准面积
        Get
            Return cStandardArea
        End Get
        Set(ByVal Value As Decimal)
            If cStandardArea <> Value Then
                cStandardArea = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardVol As Decimal        '标准体积
    Public Property StandardVol() As Decimal       '标准体积
        Get
            Return cStandardVol
        End Get
        Set(ByVal Value As Decimal)
            If cStandardVol <> Value Then
                cStandardVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardWT As Decimal        '标准重量
    Public Property StandardWT() As Decimal       '标准重量
        Get
            Return cStandardWT
        End Get
        Set(ByVal Value As Decimal)
            If cStandardWT <> Value Then
                cStandardWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private cStandardPalletQty As Decimal        '标准托数
    Public Property StandardPalletQty() As Decimal       '标准托数
        Get
            Return cStandardPalletQty
        End Get
        Set(ByVal Value As Decimal)
            If cStandardPalletQty <> Value Then
                cStandardPalletQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Private strWSObjectNo As String        '关联客户编号
    ''' <summary>
    ''' Like WareHouseNo, setting this leaves ObjStatus alone. On a loaded object the new value
    ''' therefore reaches the database only when another setter or ObjStatus marks the object
    ''' Modified.
    ''' </summary>
    Public Property WSObjectNo() As String       '关联客户编号
        Get
            Return strWSObjectNo
        End Get
        Set(ByVal Value As String)

            strWSObjectNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current WareHouseNo when lKey is empty, into the fields.
    ''' On success the key is set and the status becomes SaveAndReady, so an immediate SaveToDB
    ''' writes nothing. An empty key returns False before anything is touched. Any later failure
    ''' clears the object through ClearData.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As String = "") As Boolean
        '根据自己的属性装载对象
        On Error GoTo ErrorHandler
        strErrorMsg = ""
        If String.IsNullOrEmpty(lKey) Then
            lKey = strWareHouseNo
        End If
        If String.IsNullOrEmpty(lKey) Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then '数据库已连接

            ' LoadDataFromDB fills every field except the key, which is assigned here once the row
            ' has been found.
            If LoadDataFromDB(lKey) Then
                '对象属性赋值

                strWareHouseNo = lKey
                LoadFromDB = True

            Else
                ' A missing row gives no message of its own, but the handler still clears the
                ' object. After LoadFromDB("009") with no such row, the object is a blank AddNew
                ' with an empty key.
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联络"
            GoTo ErrorHandler
        End If

        ' LoadDataFromDB writes the backing fields directly, so no setter has touched the status.
        ' It is set here so that the freshly read values count as saved.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady
        Exit Function
ErrorHandler:
        ' ClearData also sets AddNew and empties the key, so a failed load never leaves a
        ' half-filled object marked as saved.
        ClearData()

        ' The message is emptied at the start of each load, so ErrorMessage holds only this
        ' call's failure.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares an unsaved copy of a row: the fields hold the row's values, the key is emptied and
    ''' the status is AddNew. The next SaveToDB then inserts the copy under a generated number.
    ''' ErrorMessage is cleared only when the call goes through LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As String = "") As Boolean
        '根据自己的属性装载对象
        If String.IsNullOrEmpty(lKey) Then
            lKey = strWareHouseNo
        End If
        If String.IsNullOrEmpty(lKey) Then
            Return False
        End If
        ' Shortcut for when the object already holds this row unchanged: the in-memory values are
        ' reused with no database read. For example, after LoadFromDB("003"), a call to
        ' CopyFromDB("003") just empties the key and sets AddNew.
        If lKey = strWareHouseNo And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady Then
            strWareHouseNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_AddNew
            Return True
        End If
        ' Every other case reloads from the database. If the object holds the same number but is
        ' Modified, its unsaved edits are replaced by the stored values before copying, and a
        ' failed load leaves the object cleared.
        If LoadFromDB(lKey) Then
            strWareHouseNo = "" '按照密令生成新的键值
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_AddNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to ObjStatus and returns True on success, after which the status
    ''' is SaveAndReady. A second call right after a successful one takes the SaveAndReady branch
    ''' and does nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        strErrorMsg = ""
        If G_objService.DB_IsConnect() Then '数据库已连接
            Dim strSQL As String
            Select Case lObjStatus  '根据不同的状态分别进行处理
                Case SysConst.SysObjStatusConstants.SysObjStatus_AddNew
                    ' A key set by the caller is inserted as given, and only an empty one is
                    ' generated. The key has to be in place before GetInsertSQL runs, because the
                    ' insert includes it.
                    If strWareHouseNo.Length = 0 Then

                        ' Asks the service for the next number, passing the maintained field names
                        ' for the number and the Chinese name, an empty string and "001".
                        strWareHouseNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.SysMTClass_MTWareHouse, SysConst.MTWareHouseConstants.SysMTWareHouseField_WareHouseNo), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.SysMTClass_MTWareHouse, SysConst.MTWareHouseConstants.SysMTWareHouseField_WareHouseNameC), "", "001")
                    End If

                    strSQL = GetInsertSQL()  '产生插入命令

                    ' If the insert fails, the generated number stays in strWareHouseNo and the
                    ' status stays AddNew. A retry therefore inserts under that same number
                    ' without generating another.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatus_Modified
                    ' Updates every column except the key, not only the changed ones, and matches
                    ' the row by the current WareHouseNo.
                    strSQL = GetUpdateSQL()  '产生更新命令
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady  '改变当前的状态
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If


                ' Nothing has changed since the last load or save, so the call succeeds without
                ' touching the database.
                Case SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady
                    SaveToDB = True
                ' Reached with UnDeleted or any other status set through ObjStatus, and nothing is
                ' written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联络"
            GoTo ErrorHandler
        End If
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey, or for the current number when lKey is empty, and on success
    ''' clears this object. The clear happens whichever number was deleted, so Delete("005") on an
    ''' object holding "003" still blanks the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As String = "") As Boolean
        '删除指明编号的对象
        On Error GoTo ErrorHandler
        strErrorMsg = ""
        If String.IsNullOrEmpty(lKey) Then
            lKey = strWareHouseNo
        End If
        ' With no number at all, the call fails early with a prompt message and runs no SQL.
        If String.IsNullOrEmpty(lKey) Then
            Delete = False
            strErrorMsg = "请输入编号"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then   '数据库已联接
            Dim strSQL As String
            ' The number is text and is matched as it stands, so "007" deletes only "007".
            strSQL = "Delete From MTWareHouse Where WareHouseNo= '" & G_objService.SB_FormatSQLString(lKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_AddNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联络"
            GoTo ErrorHandler
        End If
        ' ClearData resets every field and the key, so the deleted row's values cannot be saved
        ' back by a later SaveToDB without being set again.
        ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Runs the select for the key and copies each column into its backing field without going
    ''' through the setters, which leaves the status for LoadFromDB to set. It returns False with no
    ''' message when no row matches. It returns False with the runtime error text on any exception,
    ''' and by then some fields may already hold the new row's values.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As String) As Boolean
        '从数据库装载数据
        On Error GoTo ErrorHandler
        Dim oRS As ADODB.Recordset = Nothing ' 记录集
        oRS = G_objService.DB_ExecSelectSQL("Select * From MTWareHouse Where WareHouseNo = '" & G_objService.SB_FormatSQLString(lKey) & "'", False)
        ' On no match the recordset is closed here, because this path does not pass through the
        ' handler that closes it.
        If oRS.EOF Then
            oRS.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True
        '对象属性赋值

        strWareHouseNameC = G_objService.SB_MyTrim(oRS.Fields("WareHouseNameC").Value)
        strWareHouseNameE = G_objService.SB_MyTrim(oRS.Fields("WareHouseNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(oRS.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(oRS.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(oRS.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(oRS.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(oRS.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(oRS.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(oRS.Fields("StandarCode").Value)
        strClassNo = G_objService.SB_MyTrim(oRS.Fields("ClassNo").Value)
        strPicPath1 = G_objService.SB_MyTrim(oRS.Fields("PicPath1").Value)
        strPicPath2 = G_objService.SB_MyTrim(oRS.Fields("PicPath2").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(oRS.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(oRS.Fields("MakingDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(oRS.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(oRS.Fields("SectionNo").Value)
        cStandardQty = G_objService.SB_MyVal(oRS.Fields("StandardQty").Value)
        cStandardArea = G_objService.SB_MyVal(oRS.Fields("StandardArea").Value)
        cStandardVol = G_objService.SB_MyVal(oRS.Fields("StandardVol").Value)
        cStandardWT = G_objService.SB_MyVal(oRS.Fields("StandardWT").Value)
        cStandardPalletQty = G_objService.SB_MyVal(oRS.Fields("StandardPalletQty").Value)
        strWSObjectNo = G_objService.SB_MyTrim(oRS.Fields("WSObjectNo").Value)

        oRS.Close()
        Exit Function
ErrorHandler:
        ' The recordset may be Nothing if the select itself failed, or it may already be closed,
        ' so it is closed only while still open.
        If oRS IsNot Nothing AndAlso oRS.State = ObjectStateEnum.adStateOpen Then oRS.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds an Update that sets every stored column except WareHouseNo. Text values pass through
    ''' SB_FormatSQLString and are quoted, while integers and decimals are concatenated unquoted.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        '获取更新数据库的SQL语句
        Dim strSQL As String
        strSQL = "Update MTWareHouse Set "
        strSQL = strSQL & "WareHouseNameC='" & G_objService.SB_FormatSQLString(strWareHouseNameC) & "',"
        strSQL = strSQL & "WareHouseNameE='" & G_objService.SB_FormatSQLString(strWareHouseNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "PicPath1='" & G_objService.SB_FormatSQLString(strPicPath1) & "',"
        strSQL = strSQL & "PicPath2='" & G_objService.SB_FormatSQLString(strPicPath2) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' With the ClearData default, this clause reads MakingDate='1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "StandardQty=" & cStandardQty & ","
        strSQL = strSQL & "StandardArea=" & cStandardArea & ","
        strSQL = strSQL & "StandardVol=" & cStandardVol & ","
        strSQL = strSQL & "StandardWT=" & cStandardWT & ","
        strSQL = strSQL & "WSObjectNo='" & G_objService.SB_FormatSQLString(strWSObjectNo) & "',"
        ' This is the last column, so it has no trailing comma before the Where clause.
        strSQL = strSQL & "StandardPalletQty=" & cStandardPalletQty & ""

        ' SaveToDB uses this only for Modified objects, which reach that status from a load or
        ' from ObjStatus, so the number is normally already set.
        strSQL = strSQL & " Where WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds an Insert that names 23 columns and gives 23 values in the same order. Adding a
    ''' column means adding it at the same position in both lists.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        '获取插入数据库的SQL语句
        Dim strSQL As String
        strSQL = "Insert Into MTWareHouse ("

        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "WareHouseNameC,"
        strSQL = strSQL & "WareHouseNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "PicPath1,"
        strSQL = strSQL & "PicPath2,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "StandardQty,"
        strSQL = strSQL & "StandardArea,"
        strSQL = strSQL & "StandardVol,"
        strSQL = strSQL & "StandardWT,"
        strSQL = strSQL & "WSObjectNo,"
        strSQL = strSQL & "StandardPalletQty"
        strSQL = strSQL & ") Values("
        ' Values follow the column list one for one: quoted, escaped text for strings, quoted
        ' formatted text for the date, and bare numbers for the rest.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "" & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "" & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPicPath1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPicPath2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "" & cStandardQty & ","
        strSQL = strSQL & "" & cStandardArea & ","
        strSQL = strSQL & "" & cStandardVol & ","
        strSQL = strSQL & "" & cStandardWT & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWSObjectNo) & "',"
        strSQL = strSQL & "" & cStandardPalletQty & ""

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every saved field to empty text, zero or 1900-01-01 and sets AddNew. The object then
    ''' behaves as a new record whose number SaveToDB generates, and ErrorMessage is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除所有属性,准备新键一个对象
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_AddNew
        strWareHouseNo = ""
        strWareHouseNameC = ""
        strWareHouseNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strClassNo = ""
        strPicPath1 = ""
        strPicPath2 = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strSectionNo = ""
        cStandardQty = 0
        cStandardArea = 0
        cStandardVol = 0
        cStandardWT = 0
        cStandardPalletQty = 0
        strWSObjectNo = ""

    End Sub

    ''' <summary>
    ''' Called from the constructor, so a new object starts in the same blank AddNew state as after
    ''' ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Called by the setters after a real change. Only SaveAndReady moves, to Modified, and the
    ''' other statuses are kept. For example, a loaded object whose Note is set becomes Modified,
    ''' and SaveToDB then issues an Update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '修改对象的状态
        Select Case lObjStatus
            ' A new, unsaved object stays AddNew after edits, so SaveToDB still inserts it rather
            ' than updating a row that does not exist.
            Case SysConst.SysObjStatusConstants.SysObjStatus_AddNew

            Case SysConst.SysObjStatusConstants.SysObjStatus_Modified

            Case SysConst.SysObjStatusConstants.SysObjStatus_SaveAndReady
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Modified

            ' UnDeleted is kept as it is, and SaveToDB refuses that status.
            Case SysConst.SysObjStatusConstants.SysObjStatus_UnDeleted

        End Select
    End Sub

End Class
