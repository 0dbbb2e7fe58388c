' Keeps one row of the WMSTsImpStkBarCode table in memory, a barcode line with its quantity under
' a receiving detail, and keeps it in step with the database through the shared G_objService. A
' status field drives the flow: ClearData sets Origin, LoadFromDB sets Syn, and data property
' setters turn Syn into Modified through ChangeObjStatus. SaveToDB then picks an INSERT or UPDATE
' built by GetInsertSQL or GetUpdateSQL. CopyFromDB reuses a loaded row as a new unsaved record.
' Failures append text to ErrorMessage and return False rather than raising.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex


Public Class WMSTsImpStkBarCode
    Inherits SysBaseCargo

    ''' <summary>
    ''' SaveToDB acts on this value: Origin inserts, Modified updates, Syn does nothing, and any
    ''' other value fails.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants '常量标志
    Private strErrorMsg As String '错误信息
    ''' <summary>
    ''' -1 means not stored yet; LoadFromDB, CopyFromDB and Delete treat any negative key as no key.
    ''' </summary>
    Private lImpStkBarCodeID As Int32 '入库单条码明细ID
    Private lImpStkDtlID As Int32 '入库单明细ID
    Private lItemDtlID As Int32 '货品信息
    Private strDtlBarCode As String '单品条码
    Private cDtlBarCodeQty As Decimal '明细单品数量

    Public Sub New()
        SetDefaultNew()
    End Sub

    '控制对象变量赋值
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Only a connected server replaces G_objService; on False the earlier service stays in
        ' use.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '定义属性
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As SysConst.SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so callers can force any state, including
            ' one SaveToDB rejects.
            If lObjStatus = lStatus Then Exit Property
            lObjStatus = lStatus
        End Set
    End Property
    '定义属性
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal strMsg As String)
            strErrorMsg = strMsg
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other data properties, this setter does not call ChangeObjStatus, so changing
    ''' only the key leaves a Syn object with nothing for SaveToDB to write.
    ''' </summary>
    Public Property ImpStkBarCodeID() As Int32
        Get
            ImpStkBarCodeID = lImpStkBarCodeID
        End Get
        Set(ByVal lKey As Int32)
            lImpStkBarCodeID = lKey
        End Set
    End Property
    Public Property ImpStkDtlID() As Int32
        Get
            ImpStkDtlID = lImpStkDtlID
        End Get
        Set(ByVal lKey As Int32)
            ' Returning early on an equal value keeps a synchronized object Syn when nothing
            ' really changed.
            If lImpStkDtlID = lKey Then Exit Property
            lImpStkDtlID = lKey
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItemDtlID() As Int32
        Get
            ItemDtlID = lItemDtlID
        End Get
        Set(ByVal lKey As Int32)
            If lItemDtlID = lKey Then Exit Property
            lItemDtlID = lKey
            ChangeObjStatus()
        End Set
    End Property
    Public Property DtlBarCode() As String
        Get
            DtlBarCode = strDtlBarCode
        End Get
        Set(ByVal strValue As String)
            If strDtlBarCode = strValue Then Exit Property
            strDtlBarCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property DtlBarCodeQty() As Decimal
        Get
            DtlBarCodeQty = cDtlBarCodeQty
        End Get
        Set(ByVal cValue As Decimal)
            If cDtlBarCodeQty = cValue Then Exit Property
            cDtlBarCodeQty = cValue
            ChangeObjStatus()
        End Set
    End Property


    '定义功能函数
    '按主键装载对象信息
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Every failure jumps to L1, which clears the fields as well as recording the error.
        On Error GoTo L1
        Dim bRet As Boolean

        ' For example, LoadFromDB() on an object holding key 25 reloads row 25; if the held key is
        ' -1 it returns False without clearing anything or setting a message.
        If lKey < 0 Then lKey = lImpStkBarCodeID '没有给出关键字则使用已经存在的主键
        If lKey < 0 Then Return False
        bRet = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lImpStkBarCodeID = lKey '成功则保存主键
                bRet = True
            Else '没有找到则直接退出,数据会在装载时清空
                ' A missing row goes to L1 and ClearData, so a failed reload wipes whatever the
                ' object held.
                GoTo L1
            End If
        Else 'No Database
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Set here because LoadDataFromDB fills fields but never touches the status.
        lObjStatus = SysConst.SysObjStatusConstants.Syn

        Return bRet
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bRet As Boolean
        '没有给出参数时赋值当前主键
        If lKey < 0 Then lKey = lImpStkBarCodeID
        If lKey < 0 Then Return False '没有主键返回假
        '调数据库中的内容到当前对象
        If lKey = lImpStkBarCodeID And lObjStatus = SysConst.SysObjStatusConstants.Syn Then '对象相同，直接用当前
            ' The row is already in memory and unmodified, so no query is needed; dropping the key
            ' and setting Origin makes the next SaveToDB insert a new row with the same values.
            lImpStkBarCodeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Origin
            Return True
        End If
        '对象不相同，需要从库中载入
        bRet = LoadFromDB(lKey)
        If bRet Then '载入成功
            lImpStkBarCodeID = -1 '改变本对象主键，因为已经不是原来的库关键字，而是新增时才有的
            lObjStatus = SysConst.SysObjStatusConstants.Origin
            Return True
        Else
            Return False
        End If
    End Function

    '把当前对象保存到数据库中
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Origin
                    strSQL = GetInsertSQL()
                    ' The key comes back from DB_GetInsertID; a result of zero or less counts as
                    ' failure and is left in lImpStkBarCodeID.
                    lImpStkBarCodeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lImpStkBarCodeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Syn
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Syn
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Syn
                    ' Nothing pending, so success without sending SQL.
                    bRet = True
                Case Else
                    ' Reached for Deleted or any other status.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else 'No Database
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bRet
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '按主键删除数据库内容
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String
        If lKey < 0 Then lKey = lImpStkBarCodeID '没有给出关键字则使用已经存在的主键
        If lKey < 0 Then
            bRet = False
            strErrorMsg = "请输入编号!"
            Return bRet
        End If

        bRet = False

        If G_objService.DB_IsConnect() Then
            '准备Delete语句
            strSQL = "Delete From WMSTsImpStkBarCode Where ImpStkBarCodeID= " & lKey

            '执行语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Together with ClearData below, a successful delete leaves a blank Origin object,
                ' so saving it again would insert a new row.
                lObjStatus = SysConst.SysObjStatusConstants.Origin
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True
        Else 'No Database
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '清除数据
        ClearData()
        Return bRet
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '################################################################################
    '定义内部过程
    '################################################################################

    '从数据库中调数据到已经建立好的对象中
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim bRet As Boolean
        Dim rsData As Recordset

        ' The key is an Int32, so only a number is concatenated into the WHERE clause.
        rsData = G_objService.DB_ExecSelectSQL("Select * From WMSTsImpStkBarCode Where ImpStkBarCodeID = " & lKey, False)
        If rsData.EOF Then
            bRet = False
            rsData.Close()
            Exit Function
        End If

        bRet = True
        lImpStkBarCodeID = G_objService.SB_MyVal(rsData.Fields("ImpStkBarCodeID").Value)
        lImpStkDtlID = G_objService.SB_MyVal(rsData.Fields("ImpStkDtlID").Value)
        lItemDtlID = G_objService.SB_MyVal(rsData.Fields("ItemDtlID").Value)
        strDtlBarCode = G_objService.SB_MyTrim(rsData.Fields("DtlBarCode").Value)
        cDtlBarCodeQty = G_objService.SB_MyVal(rsData.Fields("DtlBarCodeQty").Value)
        rsData.Close()

        Return bRet
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only when it is open, so the error path does not leave it open.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function

    ''' <summary>
    ''' With fields 3, 7, "ABC", 2 and key 12 this yields: Update WMSTsImpStkBarCode Set
    ''' ImpStkDtlID=3,ItemDtlID=7,DtlBarCode='ABC',DtlBarCodeQty=2 Where ImpStkBarCodeID=12.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        'Update
        strSQL = "Update WMSTsImpStkBarCode Set "   '建立SQL
        strSQL = strSQL & "ImpStkDtlID=" & lImpStkDtlID & ","
        strSQL = strSQL & "ItemDtlID=" & lItemDtlID & ","
        '字符串数据使用单引号
        strSQL = strSQL & "DtlBarCode='" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        '数值型不用单引号
        strSQL = strSQL & "DtlBarCodeQty=" & cDtlBarCodeQty & ""
        '限定更新范围
        strSQL = strSQL & " Where ImpStkBarCodeID=" & lImpStkBarCodeID

        Return strSQL
    End Function

    ''' <summary>
    ''' ImpStkBarCodeID is left out of the column list, so the database supplies the key that
    ''' SaveToDB reads back.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        'Insert
        strSQL = "Insert Into WMSTsImpStkBarCode ("      '建立SQL
        strSQL = strSQL & "ImpStkDtlID,"
        strSQL = strSQL & "ItemDtlID,"
        strSQL = strSQL & "DtlBarCode,"
        strSQL = strSQL & "DtlBarCodeQty"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lImpStkDtlID & ","
        strSQL = strSQL & lItemDtlID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        strSQL = strSQL & cDtlBarCodeQty & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '清除内部变量(数据和状态)
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets keys to -1, the barcode to an empty string and the quantity to zero, the state
        ' LoadFromDB and Delete fall back to.
        lObjStatus = SysConst.SysObjStatusConstants.Origin
        lImpStkBarCodeID = -1
        lImpStkDtlID = -1
        lItemDtlID = -1
        strDtlBarCode = ""
        cDtlBarCodeQty = 0
    End Sub

    '设置对象缺省是新建对象状态
    Private Sub SetDefaultNew()
        ' The constructor comes through here, so every new object starts in Origin and its first
        ' SaveToDB inserts.
        ClearData()
    End Sub

    '设置对象状态,应该在不同的属性设置时调用.
    Private Sub ChangeObjStatus()
        ' Only Syn moves to Modified; Origin stays Origin so an unsaved object still inserts, and
        ' Modified and Deleted are left unchanged.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Origin
            Case SysConst.SysObjStatusConstants.Modified
            Case SysConst.SysObjStatusConstants.Syn
                lObjStatus = SysConst.SysObjStatusConstants.Modified
            Case SysConst.SysObjStatusConstants.Deleted
        End Select

    End Sub

End Class
