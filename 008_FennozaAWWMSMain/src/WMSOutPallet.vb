' Keeps one WMSOutPallet row in memory and tracks whether it is new, unchanged since it was loaded
' or saved, or edited. Property setters move a loaded object to Dirty through ChangeObjStatus.
' SaveToDB uses that status to choose between an insert and an update, and runs the SQL it builds
' through G_objService, which SetService must supply first. Delete removes the pallet's
' WMSOutBoxDtl rows before the pallet row. MakeFromPallet turns a stored pallet's remaining
' quantities into a new out-pallet with box details, then CheckTotal rolls those details up into
' totals.
Imports System.Math
Imports ADODB
Imports CalvoBex

Public Class WMSOutPallet : Inherits SysBaseCargo

    '对象状态
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.New_Uninitialized

    '错误信息
    Private strErrorMsg As String = ""

    '基本属性
    Private lOutPalletID As Integer                     'Int,  Not Null,出库栈板ID
    Private lOutPreMainID As Integer                    'Int,  Not Null,预出库单
    Private lOutMainID As Integer                       'Int,  Not Null,出库单
    Private lPalletID As Integer                        'Int,  Not Null,入库栈板ID
    Private strOutPalletFlowCode As String              'VarChar(16), Not Null,出库栈板流水号
    Private strOutPalletBarCode As String               'VarChar(16), Not Null,出库栈板条码
    Private strOutPalletBoxBarCode As String            'VarChar(16), Not Null,出库箱盒条码
    Private strLocationNo As String                     'VarChar(20), Not Null,库位代号
    ''' <summary>
    ''' CheckTotal writes this column in the database as the sum of the pallet's
    ''' WMSOutBoxDtl.OutCargoQty values.
    ''' </summary>
    Private cOutPalletPcsQty As Decimal                 'Decimal(16,2), Not Null,出库栈板数量
    Private cOutPalletPkgQty As Decimal                 'Decimal(16,2), Not Null,出库栈板件数
    Private cOutPalletWTQty As Decimal                  'Decimal(16,2), Not Null,出库栈板重量
    Private cOutPalletVolQty As Decimal                 'Decimal(16,2), Not Null,出库栈板体积
    Private cOutPalletOwnWTQty As Decimal               'Decimal(16,2), Not Null,栈板承重
    ''' <summary>
    ''' CheckTotal rebuilds this column from the distinct cargo numbers of the pallet's box details,
    ''' putting two spaces before each one.
    ''' </summary>
    Private strOutPalletCargoNos As String              'VarChar(300), Not Null,货物编号
    Private strOutPalletCargoNames As String            'VarChar(300), Not Null,货物名称
    ''' <summary>
    ''' MakeFromPallet sets this to 1 when it builds the out-pallet from a whole stored pallet.
    ''' </summary>
    Private lAddType As Integer                         'Int,  Not Null,添加类型
    Private lOverFlag As Integer                        'Int,  Not Null,完成标记
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and the insert and update SQL write it in that form when
    ''' nothing else is set.
    ''' </summary>
    Private dtOverDate As Date                          'SmallDateTime, Not Null,完成日期时间
    Private strOverPersonNo As String                   'VarChar(20), Not Null,完成人员编号
    Private dtMakingDate As Date                        'SmallDateTime, Not Null,制单日期
    Private strMakingPersonNo As String                 'VarChar(20), Not Null,制单人员
    Private strOutPalletNote As String                  'VarChar(100), Not Null,出库栈板说明

    ''' <summary>
    ''' Takes the service only when it reports a live connection. Otherwise it returns False and
    ''' leaves the current service unchanged.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

    '对象状态
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            ' Assigns the value directly without calling ChangeObjStatus, so a caller can force
            ' any status, for example RO to skip a save.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '基本属性
    Public Property OutPalletID As Integer
        Get
            ' Unlike the setters below it, this key setter never calls ChangeObjStatus, so
            ' assigning an ID leaves the status unchanged.
            Return lOutPalletID
        End Get
        Set(value As Integer)
            lOutPalletID = value
        End Set
    End Property
    Public Property OutPreMainID As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(value As Integer)
            ' Each setter compares the new value with the old one first. Assigning the same value
            ' again therefore does not turn an RO object into Dirty.
            If lOutPreMainID <> value Then
                lOutPreMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutMainID As Integer
        Get
            Return lOutMainID
        End Get
        Set(value As Integer)
            If lOutMainID <> value Then
                lOutMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletID As Integer
        Get
            Return lPalletID
        End Get
        Set(value As Integer)
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletFlowCode As String
        Get
            Return strOutPalletFlowCode
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' is not counted as a change.
            If strOutPalletFlowCode <> value Then
                strOutPalletFlowCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletBarCode As String
        Get
            Return strOutPalletBarCode
        End Get
        Set(value As String)
            If strOutPalletBarCode <> value Then
                strOutPalletBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletBoxBarCode As String
        Get
            Return strOutPalletBoxBarCode
        End Get
        Set(value As String)
            If strOutPalletBoxBarCode <> value Then
                strOutPalletBoxBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNo As String
        Get
            Return strLocationNo
        End Get
        Set(value As String)
            If strLocationNo <> value Then
                strLocationNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletPcsQty As Decimal
        Get
            Return cOutPalletPcsQty
        End Get
        Set(value As Decimal)
            If cOutPalletPcsQty <> value Then
                cOutPalletPcsQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletPkgQty As Decimal
        Get
            Return cOutPalletPkgQty
        End Get
        Set(value As Decimal)
            If cOutPalletPkgQty <> value Then
                cOutPalletPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletWTQty As Decimal
        Get
            Return cOutPalletWTQty
        End Get
        Set(value As Decimal)
            If cOutPalletWTQty <> value Then
                cOutPalletWTQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletVolQty As Decimal
        Get
            Return cOutPalletVolQty
        End Get
        Set(value As Decimal)
            If cOutPalletVolQty <> value Then
                cOutPalletVolQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletOwnWTQty As Decimal
        Get
            Return cOutPalletOwnWTQty
        End Get
        Set(value As Decimal)
            If cOutPalletOwnWTQty <> value Then
                cOutPalletOwnWTQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletCargoNos As String
        Get
            Return strOutPalletCargoNos
        End Get
        Set(value As String)
            If strOutPalletCargoNos <> value Then
                strOutPalletCargoNos = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletCargoNames As String
        Get
            Return strOutPalletCargoNames
        End Get
        Set(value As String)
            If strOutPalletCargoNames <> value Then
                strOutPalletCargoNames = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddType As Integer
        Get
            Return lAddType
        End Get
        Set(value As Integer)
            If lAddType <> value Then
                lAddType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag As Integer
        Get
            Return lOverFlag
        End Get
        Set(value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate As Date
        Get
            Return dtOverDate
        End Get
        Set(value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo As String
        Get
            Return strOverPersonNo
        End Get
        Set(value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPalletNote As String
        Get
            Return strOutPalletNote
        End Get
        Set(value As String)
            If strOutPalletNote <> value Then
                strOutPalletNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '**************************************
    ' 方法集
    '**************************************
    Public Sub New()
        'Initialize Object State
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' 从数据库读出
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' A key of -1 means "use the current ID". After ClearData that ID is also -1, so the
        ' method returns False at once and sets no message.
        If lKey < 0 Then lKey = lOutPalletID
        If lKey < 0 Then Return False

        LoadFromDB = False
        ' LoadDataFromDB fills the fields only after it has found a row. A missing row jumps to
        ' L1.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOutPalletID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        'Finally Setup Flags
        lObjStatus = SysConst.SysObjStatusConstants.RO
        Exit Function

' A failed load clears every field and sets the status to New_Uninitialized, so the object is
' blank with ID -1 rather than half-filled.
L1:         ClearData()
        ' The method's own message comes first, followed by whatever ErrorToString returns.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库拷贝
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOutPalletID
        ' With no key given and no current ID, the copy fails and no message is set.
        If lKey < 0 Then Return False

        ' When this object already holds that saved record, no second query runs. The ID drops to
        ' -1 and the status changes, so the next SaveToDB inserts a new row and takes the new ID.
        If lKey = lOutPalletID And lObjStatus = SysConst.SysObjStatusConstants.RO Then
            lOutPalletID = -1
            lObjStatus = SysConst.SysObjStatusConstants.New_Uninitialized
            Return True
        Else
            ' A different key, or the same key on an edited (Dirty) object, triggers a fresh load.
            ' In that case any unsaved edits are replaced by the stored values before the copy is
            ' made. The loaded flow code is kept, so the empty-code check in SaveToDB will not
            ' generate a new one.
            If LoadFromDB(lKey) Then
                lOutPalletID = -1
                lObjStatus = SysConst.SysObjStatusConstants.New_Uninitialized
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' 更新到数据库
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Dim lKeyID As Integer
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.New_Uninitialized
                    ' The flow number is generated only when the code is empty, and it must be set
                    ' before GetInsertSQL so the insert includes it.
                    If strOutPalletFlowCode.Length = 0 Then
                        strOutPalletFlowCode = G_objService.FL_GenerateFlowNo(SysConst.SysFunctionModuleConstants.WMSOUTPALLET)
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. Only a key greater
                    ' than 0 counts as success, and only then do the ID and the RO status change.
                    lKeyID = G_objService.DB_GetInsertID(strSQL)
                    If lKeyID > 0 Then
                        lOutPalletID = lKeyID
                        lObjStatus = SysConst.SysObjStatusConstants.RO
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Dirty
                    ' The update writes every column and targets the row whose key is
                    ' lOutPalletID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysConst.SysObjStatusConstants.RO
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An RO object has nothing to save, so it succeeds without touching the database.
                Case SysConst.SysObjStatusConstants.RO
                    Return True
                ' Any other status, such as Delete, is rejected and leaves the database untouched.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function

' No ClearData here, so on a failed save the object keeps its values and its status for another
' attempt.
L1:         strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' The key defaults to this object's ID. Without one, the method fails with a message and
        ' does not jump to L1, so the fields are kept.
        If lKey < 0 Then lKey = lOutPalletID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Each child box-detail row is deleted through WMSOutBoxDtl.Delete before the pallet
            ' row. If one child fails, the method returns early: the pallet row stays, and
            ' children deleted before it are already gone.
            Dim objBoxDtlAC As New WMSOutBoxDtl
            objBoxDtlAC.SetService(G_objService)

            Dim objRs As Recordset = G_objService.DB_ExecSelectSQL("Select OutBoxDtlID From WMSOutBoxDtl Where OutPalletID=" & lKey)
            While Not objRs.EOF
                If Not objBoxDtlAC.Delete(CInt(objRs.Fields("OutBoxDtlID").Value)) Then
                    strErrorMsg = "删除WMSOutBoxDtl错误!" & objBoxDtlAC.ErrorMessage
                    Return False
                End If
                objRs.MoveNext()
            End While

            ' Runs only after every child row has been removed.
            strSQL = "Delete From WMSOutPallet Where OutPalletID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                '更新对象状态
                lObjStatus = SysConst.SysObjStatusConstants.New_Uninitialized
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Return True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function

' Clears the object on a failed delete. The early return when a child delete fails does not reach
' this line.
L1:         ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库内容到本类
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        ' Reads the whole row by key. The fields are copied only when a row comes back.
        Dim objRs As Recordset = G_objService.DB_ExecSelectSQL("Select * From WMSOutPallet Where OutPalletID = " & lKey)
        ' An empty result closes the recordset and returns False, which LoadFromDB treats as a
        ' failed load.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Numbers pass through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate as
        ' they are read from the recordset.
        lOutPalletID = G_objService.SB_MyVal(objRs.Fields("OutPalletID").Value)
        lOutPreMainID = G_objService.SB_MyVal(objRs.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(objRs.Fields("OutMainID").Value)
        lPalletID = G_objService.SB_MyVal(objRs.Fields("PalletID").Value)
        strOutPalletFlowCode = G_objService.SB_MyTrim(objRs.Fields("OutPalletFlowCode").Value)
        strOutPalletBarCode = G_objService.SB_MyTrim(objRs.Fields("OutPalletBarCode").Value)
        strOutPalletBoxBarCode = G_objService.SB_MyTrim(objRs.Fields("OutPalletBoxBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(objRs.Fields("LocationNo").Value)
        cOutPalletPcsQty = G_objService.SB_MyVal(objRs.Fields("OutPalletPcsQty").Value)
        cOutPalletPkgQty = G_objService.SB_MyVal(objRs.Fields("OutPalletPkgQty").Value)
        cOutPalletWTQty = G_objService.SB_MyVal(objRs.Fields("OutPalletWTQty").Value)
        cOutPalletVolQty = G_objService.SB_MyVal(objRs.Fields("OutPalletVolQty").Value)
        cOutPalletOwnWTQty = G_objService.SB_MyVal(objRs.Fields("OutPalletOwnWTQty").Value)
        strOutPalletCargoNos = G_objService.SB_MyTrim(objRs.Fields("OutPalletCargoNos").Value)
        strOutPalletCargoNames = G_objService.SB_MyTrim(objRs.Fields("OutPalletCargoNames").Value)
        lAddType = G_objService.SB_MyVal(objRs.Fields("AddType").Value)
        lOverFlag = G_objService.SB_MyVal(objRs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objRs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRs.Fields("OverPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        strOutPalletNote = G_objService.SB_MyTrim(objRs.Fields("OutPalletNote").Value)
        objRs.Close()

        Exit Function

L0:         strErrorMsg = strErrorMsg + ErrorToString()
        ' An error can arrive before the recordset exists or after it has closed, so it is closed
        ' only when it is still open.
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Every column is written, not only the ones that changed. Text values pass through
    ''' SB_FormatSQLString inside single quotes, while integers and decimals are joined in without
    ''' quotes.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String = "Update WMSOutPallet Set "
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "OutPalletFlowCode='" & G_objService.SB_FormatSQLString(strOutPalletFlowCode) & "',"
        strSQL = strSQL & "OutPalletBarCode='" & G_objService.SB_FormatSQLString(strOutPalletBarCode) & "',"
        strSQL = strSQL & "OutPalletBoxBarCode='" & G_objService.SB_FormatSQLString(strOutPalletBoxBarCode) & "',"
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "OutPalletPcsQty=" & cOutPalletPcsQty & ","
        strSQL = strSQL & "OutPalletPkgQty=" & cOutPalletPkgQty & ","
        strSQL = strSQL & "OutPalletWTQty=" & cOutPalletWTQty & ","
        strSQL = strSQL & "OutPalletVolQty=" & cOutPalletVolQty & ","
        strSQL = strSQL & "OutPalletOwnWTQty=" & cOutPalletOwnWTQty & ","
        strSQL = strSQL & "OutPalletCargoNos='" & G_objService.SB_FormatSQLString(strOutPalletCargoNos) & "',"
        strSQL = strSQL & "OutPalletCargoNames='" & G_objService.SB_FormatSQLString(strOutPalletCargoNames) & "',"
        strSQL = strSQL & "AddType=" & lAddType & ","
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        ' Dates use the pattern yyyy-MM-dd HH:mm:ss, so the ClearData default becomes '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutPalletNote='" & G_objService.SB_FormatSQLString(strOutPalletNote) & "'"
        strSQL = strSQL & " Where OutPalletID=" & lOutPalletID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, 21 entries each. OutPalletID
    ''' is not listed, because the key comes back from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into WMSOutPallet ("
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "OutPalletFlowCode,"
        strSQL = strSQL & "OutPalletBarCode,"
        strSQL = strSQL & "OutPalletBoxBarCode,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "OutPalletPcsQty,"
        strSQL = strSQL & "OutPalletPkgQty,"
        strSQL = strSQL & "OutPalletWTQty,"
        strSQL = strSQL & "OutPalletVolQty,"
        strSQL = strSQL & "OutPalletOwnWTQty,"
        strSQL = strSQL & "OutPalletCargoNos,"
        strSQL = strSQL & "OutPalletCargoNames,"
        strSQL = strSQL & "AddType,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutPalletNote"
        strSQL = strSQL & ") Values("
        ' The values follow the column order above: three integer IDs first, then the text,
        ' quantity, flag and date fields.
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletFlowCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletBoxBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & cOutPalletPcsQty & ","
        strSQL = strSQL & cOutPalletPkgQty & ","
        strSQL = strSQL & cOutPalletWTQty & ","
        strSQL = strSQL & cOutPalletVolQty & ","
        strSQL = strSQL & cOutPalletOwnWTQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletCargoNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletCargoNames) & "',"
        strSQL = strSQL & lAddType & ","
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletNote) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function


    ''' <summary>
    ''' 清除类数据
    ''' </summary>
    ''' <param name="bCopy">是否为拷贝</param>
    ''' <remarks></remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the status to New_Uninitialized, so the next SaveToDB inserts a row.
        lObjStatus = SysConst.SysObjStatusConstants.New_Uninitialized
        ' All four IDs use -1 to mean "not set". The numbers start at 0 and the text at "".
        lOutPalletID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        lPalletID = -1
        strOutPalletFlowCode = ""
        strOutPalletBarCode = ""
        strOutPalletBoxBarCode = ""
        strLocationNo = ""
        cOutPalletPcsQty = 0
        cOutPalletPkgQty = 0
        cOutPalletWTQty = 0
        cOutPalletVolQty = 0
        cOutPalletOwnWTQty = 0
        strOutPalletCargoNos = ""
        strOutPalletCargoNames = ""
        lAddType = 0
        lOverFlag = 0
        ' The string is converted implicitly to a Date, giving midnight on that day.
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strOutPalletNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub


    ''' <summary>
    ''' Only RO becomes Dirty. A new object stays new, so edits made before its first save still
    ''' lead to an insert. Dirty stays Dirty, and Delete is left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.New_Uninitialized
            Case SysConst.SysObjStatusConstants.Dirty
            Case SysConst.SysObjStatusConstants.RO
                lObjStatus = SysConst.SysObjStatusConstants.Dirty
            Case SysConst.SysObjStatusConstants.Delete
        End Select
    End Sub

    ''' <summary>
    ''' Loads its own copy of the pallet to read OutPreMainID, so this object's fields are neither
    ''' used nor changed. If that load fails, nothing is updated and no message is set. Failures on
    ''' later steps are appended to strErrorMsg, and the method carries on.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)'统计求和
        Dim objPallet As New WMSOutPallet
        objPallet.SetService(G_objService)
        If objPallet.LoadFromDB(lKeyID) Then
            Dim objRs As Recordset
            Dim strCargoNos As String = ""
            Dim strCargoNames As String = ""
            ' DISTINCT gives one row per cargo number and name pair. The LEFT JOIN keeps cargo
            ' numbers that have no matching MTMaterial row.
            Dim strSQL = "Select DISTINCT WMSOutBoxDtl.OutCargoNo,MaterialNameC From WMSOutBoxDtl LEFT JOIN MTMaterial ON WMSOutBoxDtl.OutCargoNo=MTMaterial.MaterialNo Where WMSOutBoxDtl.OutPalletID=" & lKeyID
            objRs = G_objService.DB_ExecSelectSQL(strSQL)
            While Not objRs.EOF
                ' Each value gets two leading spaces. For example, cargo numbers A1 and B2 build "
                ' A1  B2". With no ORDER BY, the order is whatever the database returns.
                strCargoNos = strCargoNos & "  " & G_objService.SB_MyTrim(objRs.Fields("OutCargoNo").Value)
                strCargoNames = strCargoNames & "  " & G_objService.SB_MyTrim(objRs.Fields("MaterialNameC").Value)
                objRs.MoveNext()
            End While
            ' Piece quantity is computed inside the database. For example, box lines of 10 and 5
            ' give 15, and ISNULL gives 0 when the pallet has no lines. This sets only the
            ' database columns; no in-memory field changes.
            strSQL = "Update WMSOutPallet Set OutPalletPcsQty=(Select ISNULL(SUM(OutCargoQty),0) From WMSOutBoxDtl Where WMSOutBoxDtl.OutPalletID=WMSOutPallet.OutPalletID),"
            strSQL = strSQL & "OutPalletCargoNos='" & G_objService.SB_FormatSQLString(strCargoNos) & "',"
            strSQL = strSQL & "OutPalletCargoNames='" & G_objService.SB_FormatSQLString(strCargoNames) & "'"
            strSQL = strSQL & " Where WMSOutPallet.OutPalletID=" & lKeyID
            If Not G_objService.DB_ExecUpdateSQL(strSQL) Then
                strErrorMsg = strErrorMsg & "更新出库托板汇总错误!"
            End If
            '更新预出单明细
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysConst.SysInfoTypeConstants.WMSVersion)) > 0 Then
                ' Each item of the pre-order gets the total OutCargoQty of matching cargo across
                ' all out-pallets of that pre-order. For example, two pallets holding 4 and 6 of
                ' the item's cargo give 10.
                strSQL = "Update WMSOutPreItem Set OutPreItemOutQty=(Select ISNULL(SUM(OutCargoQty),0) From WMSOutBoxDtl,WMSOutPallet Where WMSOutBoxDtl.OutPalletID=WMSOutPallet.OutPalletID And OutCargoNo=WMSOutPreItem.OutPreItemCargoNo And WMSOutPallet.OutPreMainID=" & objPallet.OutPreMainID & ") Where OutPreMainID=" & objPallet.OutPreMainID
                If Not G_objService.DB_ExecUpdateSQL(strSQL) Then
                    strErrorMsg = strErrorMsg & "更新出库预发布汇总错误!"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works on newly created objects rather than on this instance, and only strErrorMsg on this
    ''' object is changed. The pallet must load, and no out-pallet may already exist for the same
    ''' pre-order and pallet.
    ''' </summary>
    Public Function MakeFromPallet(ByVal lMyOutPreMainID As Integer, ByVal lMyPalletID As Integer) As Boolean
        Dim objPallet As New WMSPallet
        Dim objOutPallet As New WMSOutPallet
        Dim objOutBoxDtl As New WMSOutBoxDtl
        objPallet.SetService(G_objService)
        objOutPallet.SetService(G_objService)
        objOutBoxDtl.SetService(G_objService)
        If objPallet.LoadFromDB(lMyPalletID) Then
            ' Any existing out-pallet for this pre-order and pallet means it has already been
            ' shipped, so the method refuses to create a second one.
            Dim objRs As Recordset = G_objService.DB_ExecSelectSQL("Select OutPalletID From WMSOutPallet Where OutPreMainID=" & lMyOutPreMainID & " And PalletID=" & lMyPalletID)
            If Not objRs.EOF Then        '已经出库
                strErrorMsg = "已经出库，不可操作!"
                Return False
            Else '没有出库
                objOutPallet.OutPreMainID = lMyOutPreMainID
                objOutPallet.PalletID = lMyPalletID
                ' The stored pallet's barcode becomes the out-pallet's box barcode.
                objOutPallet.OutPalletBoxBarCode = objPallet.PalletBarCode
                objOutPallet.AddType = 1    '按栈板添加
                objOutPallet.MakingDate = Now()
                objOutPallet.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.LogParaTypeConstants.UserNo)
                ' The new object is still New_Uninitialized, so this inserts and generates a flow
                ' code. Its ID is then used for the detail rows.
                If objOutPallet.SaveToDB Then
                    ' Only stock not yet shipped is taken. For example, PalletInCount 50 with
                    ' OutPcsQty 20 yields a detail row of 30, and rows with nothing left are
                    ' skipped.
                    Dim strSQL = "Select InItemCargoNo,(PalletInCount-WMSPalletDtl.OutPcsQty) AS RestQty From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And (PalletInCount-WMSPalletDtl.OutPcsQty)>0 And (WMSPalletDtl.PalletID=" & lMyPalletID & ")"
                    objRs = G_objService.DB_ExecSelectSQL(strSQL)
                    While Not objRs.EOF
                        ' One detail object serves every row, and ClearData is called at the start
                        ' of each pass before its fields are set.
                        objOutBoxDtl.ClearData()
                        objOutBoxDtl.OutPalletID = objOutPallet.OutPalletID
                        objOutBoxDtl.OutCargoNo = G_objService.SB_MyTrim(objRs.Fields("InItemCargoNo").Value)
                        objOutBoxDtl.OutCargoQty = G_objService.SB_MyVal(objRs.Fields("RestQty").Value)
                        objOutBoxDtl.MakingDate = Now()
                        objOutBoxDtl.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.LogParaTypeConstants.UserNo)
                        ' A failed detail save returns at once. The out-pallet and any details
                        ' saved before it stay in the database.
                        If Not objOutBoxDtl.SaveToDB() Then
                            strErrorMsg = "新增WMSOutBoxDtl错误!" & objOutBoxDtl.ErrorMessage
                            Return False
                        End If
                        objRs.MoveNext()
                    End While
                Else
                    strErrorMsg = objOutPallet.ErrorMessage
                    Return False
                End If
                ' Totals are computed only after all details exist. Any message from CheckTotal
                ' stays on objOutPallet, and True is returned in either case.
                objOutPallet.CheckTotal(objOutPallet.OutPalletID)
                Return True
            End If
        Else
            strErrorMsg = objPallet.ErrorMessage
            Return False
        End If
    End Function

End Class
