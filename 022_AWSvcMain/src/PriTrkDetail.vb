' Maps one PriTrkDetail row onto an object that records whether it is new, freshly loaded or
' changed. It turns that state into INSERT, UPDATE or DELETE SQL, which it sends through the
' shared G_objService connection. SetService has to be given a connected server before LoadFromDB,
' SaveToDB or Delete, since each of them tests DB_IsConnect on it. The property setters move a
' loaded object to the changed state through ChangeObjStatus, and SaveToDB picks its SQL from that
' state. When a new detail is inserted, SaveToDB may first create a PriTrkFeeOP record and link
' its ID, and it deletes that record again if the detail insert fails; Delete removes the linked
' fee row together with the detail row.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Public Class PriTrkDetail
Inherits SysBaseCargo


'服务于该件的对象状态变量
Private lObjStatus As SysObjStatusConstants
''' <summary>
''' Fixed messages replace this text, but every error handler appends ErrorToString() to it, so the
''' text of a failed call can follow text left by an earlier one.
''' </summary>
Private strErrorMsg As String           '运行错误或不成功时的错误信息提示

''' <summary>
''' -1 means no database row; it is set only by a successful load or insert, and LoadFromDB,
''' CopyFromDB and Delete fall back to it when no key is passed.
''' </summary>
Private lPriTrkDetailID As Integer     '0报价单明细唯一标示符,PriTrkDetailID, 非业务定义
Private lPriTrkMainID As Integer     '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
''' <summary>
''' Filled from the loaded row or by SaveToDB when it creates a fee record; Delete removes the
''' PriTrkFeeOP row with this ID when it is above 0.
''' </summary>
Private lPriTrkFeeOPID As Integer     '2PriTrkFeeOPID
Private lPriTrkDetailType As Integer     '3分段类型,PriTrkDetailType
Private strDtlProvinceNo As String     '4省,DtlProvinceNo
Private strDtlCityNo As String     '5市,DtlCityNo
Private strDtlAreaNo As String     '6区,DtlAreaNo
Private strDtlAddr As String     '7主要乘车点或地址,DtlAddr
Private strPriTrkDetailNote As String     '8歺车Note,PriTrkDetailNote

Public Sub New()
    Call SetDefaultNew()
End Sub

''' <summary>
''' The shared service is replaced only when the new one is connected; otherwise the previous
''' service stays in place and False is returned.
''' </summary>
Public Function SetService(ByVal objSvc As SysServer) As Boolean
    If objSvc.DB_IsConnect() Then
        G_objService = objSvc
        SetService = True
    Else
        SetService = False
    End If
End Function

''' <summary>
''' Lets a caller force a state, for example Locked, which SaveToDB rejects because no case there
''' matches it.
''' </summary>
Public Property ObjStatus() As SysObjStatusConstants
    Get
        ObjStatus = lObjStatus
    End Get
    Set(ByVal Value As SysObjStatusConstants)
        If lObjStatus <> Value Then
            lObjStatus = Value
        End If
    End Set
End Property

Public ReadOnly Property ErrorMessage() As String
    Get
        ErrorMessage = strErrorMsg
    End Get
End Property


                                     
''' <summary>
''' Unlike the other setters, this one does not mark the object as changed, so assigning an ID and
''' then calling LoadFromDB() with no argument loads that row.
''' </summary>
Public Property PriTrkDetailID() As Integer     '0报价单明细唯一标示符,PriTrkDetailID, 非业务定义
    Get
        PriTrkDetailID = lPriTrkDetailID
    End Get
    Set(ByVal Value As Integer)
        lPriTrkDetailID = Value
    End Set
End Property
    
''' <summary>
''' Each setter compares before assigning, so writing back the same value leaves a loaded object
''' unchanged and SaveToDB skips the write.
''' </summary>
Public Property PriTrkMainID() As Integer     '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
    Get
        PriTrkMainID = lPriTrkMainID
    End Get
    Set(ByVal Value As Integer)
        If lPriTrkMainID <> Value Then
            lPriTrkMainID = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property PriTrkFeeOPID() As Integer     '2PriTrkFeeOPID
    Get
        PriTrkFeeOPID = lPriTrkFeeOPID
    End Get
    Set(ByVal Value As Integer)
        If lPriTrkFeeOPID <> Value Then
            lPriTrkFeeOPID = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property PriTrkDetailType() As Integer     '3分段类型,PriTrkDetailType
    Get
        PriTrkDetailType = lPriTrkDetailType
    End Get
    Set(ByVal Value As Integer)
        If lPriTrkDetailType <> Value Then
            lPriTrkDetailType = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DtlProvinceNo() As String     '4省,DtlProvinceNo
    Get
        DtlProvinceNo = strDtlProvinceNo
    End Get
    Set(ByVal Value As String)
        If strDtlProvinceNo <> Value Then
            strDtlProvinceNo = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DtlCityNo() As String     '5市,DtlCityNo
    Get
        DtlCityNo = strDtlCityNo
    End Get
    Set(ByVal Value As String)
        If strDtlCityNo <> Value Then
            strDtlCityNo = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DtlAreaNo() As String     '6区,DtlAreaNo
    Get
        DtlAreaNo = strDtlAreaNo
    End Get
    Set(ByVal Value As String)
        If strDtlAreaNo <> Value Then
            strDtlAreaNo = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DtlAddr() As String     '7主要乘车点或地址,DtlAddr
    Get
        DtlAddr = strDtlAddr
    End Get
    Set(ByVal Value As String)
        If strDtlAddr <> Value Then
            strDtlAddr = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property PriTrkDetailNote() As String     '8歺车Note,PriTrkDetailNote
    Get
        PriTrkDetailNote = strPriTrkDetailNote
    End Get
    Set(ByVal Value As String)
        If strPriTrkDetailNote <> Value Then
            strPriTrkDetailNote = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    

'从数据库中调入其内容,如果应该有,则返回true,否则返回false
'最经常使用的程序
Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    '出错处理转向
    On Error GoTo err_LoadFromDB

    ' A negative argument falls back to the current ID; if that is also negative, as after
    ' ClearData, the function returns False without touching fields or message.
    If lKey < 0 Then lKey = lPriTrkDetailID
    If lKey < 0 Then Exit Function

    LoadFromDB = False
    If G_objService.DB_IsConnect Then
        If LoadDataFromDB(lKey) Then
            ' The key becomes the object's ID only after the row has actually been read.
            lPriTrkDetailID = lKey
            LoadFromDB = True
        Else
            GoTo err_LoadFromDB
        End If
    Else
        strErrorMsg = "没有数据库联结!"
        GoTo err_LoadFromDB
    End If
    
    '修改状态
    lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB
    Exit Function
err_LoadFromDB:
    ' Failure resets every field, the ID to -1 and the status to UpdateNew, so no half-loaded
    ' record is left behind.
    Call ClearData(False)
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
End Function

'将另一个商品从数据库中复制到本对象中,并没有写到数据库中.
Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

    ' With a matching key and freshly loaded data, no reload happens. Only the status and the ID
    ' change, so the next SaveToDB inserts a new row.
    If lKey < 0 Then lKey = lPriTrkDetailID

    If lKey < 0 Then
        CopyFromDB = False
    ElseIf lKey = lPriTrkDetailID And lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB Then
        '当前对象的数值是由数据库中调入且当前数据与数据库中的数据相同
        '不用调入数据库,避免占用太多网络资源
        
        '修改状态
        lPriTrkDetailID = -1
        ' With ID -1 and UpdateNew, the next SaveToDB inserts the copied values as a new row,
        ' keeping lPriTrkFeeOPID unless a new fee record is created for it.
        lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
        
        CopyFromDB = True
    ElseIf LoadFromDB(lKey) Then
        '修改状态
        lPriTrkDetailID = -1
        lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
        CopyFromDB = True
    Else
        ' LoadFromDB has already cleared the fields on this path.
        CopyFromDB = False
    End If

End Function
    
'如果对象状态是SaveNew,则转换成INSERT的SQL语句
'如果对象状态是Update,则转换成Update的SQL语句
'如果对象状态是其他状态,则返回错误
Public Function SaveToDB() As Boolean
    Dim strSQL As String
    ' Stays -1 unless this call created a fee record, so the error handler deletes only a fee
    ' record made in the same call.
    Dim lNewFeeOPID As Integer = -1
    '出错处理转向
    On Error GoTo err_SaveToDB

    SaveToDB = False
    If G_objService.DB_IsConnect Then
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_UpdateNew
                '文件在内存,还未写到数据库
                If (lPriTrkDetailID < 1) AndAlso (G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21101)) = 1) Then '如果没有数据库编号id，则需要再去插入另一个数据库，得到财务的ID号码
                    Dim objPriTrkFeeOP As New PriTrkFeeOP
                    Call objPriTrkFeeOP.SetService(G_objService)
                    ' If the fee record cannot be saved, its ID is not taken and the insert goes
                    ' ahead with the existing lPriTrkFeeOPID.
                    If objPriTrkFeeOP.SaveToDB() Then
                        lPriTrkFeeOPID = objPriTrkFeeOP.PriTrkFeeOPID
                        lNewFeeOPID = lPriTrkFeeOPID
                    End If
                End If
                strSQL = GetInsertSQL
                ' The returned ID is taken as the new key; a value of 0 or less counts as failure
                ' and leads to the fee cleanup in the handler.
                lPriTrkDetailID = G_objService.DB_GetInsertID(strSQL, False)            '新增一笔数据到数据库中
                If lPriTrkDetailID > 0 Then
                    MyClass.lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo err_SaveToDB
                End If
            ' Only a loaded and then changed object is updated, and the WHERE clause uses the
            ' current PriTrkDetailID.
            Case SysObjStatusConstants.SysObjStatus_UpdateFromDB_Changed
                strSQL = GetUpdateSQL
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo err_SaveToDB
                End If
            Case SysObjStatusConstants.SysObjStatus_UpdateFromDB
                '文件没有变化过,因而不用写到数据库中
                SaveToDB = True
            ' Locked and any other state end here, so such an object is never written.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo err_SaveToDB
        End Select
    Else
        strErrorMsg = "没有数据库联结!"
        GoTo err_SaveToDB
    End If
    
    Exit Function
err_SaveToDB:
    strErrorMsg = strErrorMsg & ErrorToString()
    ' If fee record 57 was created but the insert returned 0, the detail ID is below 1 and
    ' lNewFeeOPID is 57, so fee record 57 is deleted and the link reset to -1; a failed update
    ' leaves lNewFeeOPID at -1 and deletes nothing.
    If lNewFeeOPID > 0 And lPriTrkDetailID < 1 Then
        Dim objFeeOPDel As New PriTrkFeeOP
        Call objFeeOPDel.SetService(G_objService)
        Call objFeeOPDel.Delete(lNewFeeOPID)
        lPriTrkFeeOPID = -1
    End If
    SaveToDB = False
End Function
    
Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    '出错处理转向
    On Error GoTo err_Delete
    
    Dim strSQL As String
    
    If lKey < 0 Then lKey = lPriTrkDetailID

    ' An ID of -1, as on a cleared object, stops here with a fixed message.
    If lKey < 0 Then
        Delete = False
        strErrorMsg = "请输入编号!"
        Exit Function
    End If

    Delete = False
    If G_objService.DB_IsConnect Then
        ' LoadDataFromDB is used instead of LoadFromDB, so a missing row does not clear the
        ' fields. No fee record is deleted then.
        Dim bFound As Boolean
        bFound = LoadDataFromDB(lKey)
        ' The detail and fee DELETE statements are joined by a line break and sent as one batch to
        ' DB_ExecUpdateSQL.
        strSQL = "Delete From PriTrkDetail Where PriTrkDetailID= " & CStr(lKey)
        ' lPriTrkFeeOPID here comes from the row just read for lKey, which overwrote this object's
        ' fields even when lKey is another row's ID.
        If bFound And lPriTrkFeeOPID > 0 Then
            strSQL = strSQL & vbNewLine & "Delete From PriTrkFeeOP Where PriTrkFeeOPID= " & CStr(lPriTrkFeeOPID)
        End If
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
            Delete = True
        Else
            strErrorMsg = "删除数据错误!"
            GoTo err_Delete
        End If
        Delete = True
    Else
        strErrorMsg = "没有数据库联结!"
        GoTo err_Delete
    End If
    
    ' Reached only after a successful delete; the object ends up cleared with ID -1.
    Call ClearData(False)
    
    Exit Function
err_Delete:
    strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
End Function

'Private                                                                         Procedures
'Private                                                                         Procedures
'Private                                                                         Procedures

'将记录从数据库中调入本类的数据成员
Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    Dim rs As Recordset

    '出错处理转向
    On Error GoTo err_LoadDataFromDB
    
    ' Fields are assigned directly below, so the status is not changed here, and lPriTrkDetailID
    ' is left for the caller to set.
    rs = G_objService.DB_ExecSelectSQL("Select * From PriTrkDetail Where PriTrkDetailID = " & CStr(lKey), False)
    ' With no matching row, False is returned and the current fields stay as they are.
    If rs.EOF Then
        LoadDataFromDB = False
        
        rs.Close()
        Exit Function
    End If

    LoadDataFromDB = True

    lPriTrkMainID = G_objService.SB_MyVal(rs.Fields!PriTrkMainID.Value)               '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
    lPriTrkFeeOPID = G_objService.SB_MyVal(rs.Fields!PriTrkFeeOPID.Value)               '2PriTrkFeeOPID
    lPriTrkDetailType = G_objService.SB_MyVal(rs.Fields!PriTrkDetailType.Value)               '3分段类型,PriTrkDetailType
    strDtlProvinceNo = G_objService.SB_MyTrim(rs.Fields!DtlProvinceNo.Value)          '4省,DtlProvinceNo
    strDtlCityNo = G_objService.SB_MyTrim(rs.Fields!DtlCityNo.Value)          '5市,DtlCityNo
    strDtlAreaNo = G_objService.SB_MyTrim(rs.Fields!DtlAreaNo.Value)          '6区,DtlAreaNo
    strDtlAddr = G_objService.SB_MyTrim(rs.Fields!DtlAddr.Value)          '7主要乘车点或地址,DtlAddr
    strPriTrkDetailNote = G_objService.SB_MyTrim(rs.Fields!PriTrkDetailNote.Value)          '8歺车Note,PriTrkDetailNote
    rs.Close()
    
    Exit Function
err_LoadDataFromDB:
    strErrorMsg = strErrorMsg & ErrorToString()
    ' The recordset is closed only if it was obtained and is still open.
    If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
    LoadDataFromDB = False
End Function
    
'update prepared sql
Private Function GetUpdateSQL() As String
    Dim strSQL As String

    ' All eight columns are written whatever changed; text values are passed through
    ' SB_FormatSQLString and quoted, while numbers are inlined.
    strSQL = "Update PriTrkDetail Set "
    strSQL = strSQL & "PriTrkMainID=" & lPriTrkMainID & ","          '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
    strSQL = strSQL & "PriTrkFeeOPID=" & lPriTrkFeeOPID & ","          '2PriTrkFeeOPID
    strSQL = strSQL & "PriTrkDetailType=" & lPriTrkDetailType & ","          '3分段类型,PriTrkDetailType
    strSQL = strSQL & "DtlProvinceNo='" & G_objService.SB_FormatSQLString(strDtlProvinceNo) & "',"          '4省,DtlProvinceNo
    strSQL = strSQL & "DtlCityNo='" & G_objService.SB_FormatSQLString(strDtlCityNo) & "',"          '5市,DtlCityNo
    strSQL = strSQL & "DtlAreaNo='" & G_objService.SB_FormatSQLString(strDtlAreaNo) & "',"          '6区,DtlAreaNo
    strSQL = strSQL & "DtlAddr='" & G_objService.SB_FormatSQLString(strDtlAddr) & "',"          '7主要乘车点或地址,DtlAddr
    strSQL = strSQL & "PriTrkDetailNote='" & G_objService.SB_FormatSQLString(strPriTrkDetailNote) & "'"          '8歺车Note,PriTrkDetailNote
    ' Depends on a valid loaded ID; with ID -1 the WHERE clause matches no row.
    strSQL = strSQL & " Where PriTrkDetailID=" & CStr(lPriTrkDetailID)
    
    '传回更新的SQL语句
    GetUpdateSQL = strSQL
End Function
    
'insert prepared SQL
Private Function GetInsertSQL() As String
    Dim strSQL As String

    ' PriTrkDetailID is left out of the column list, and the new ID comes back from
    ' DB_GetInsertID; the column list and the values list must keep the same order.
    strSQL = "Insert Into PriTrkDetail ("
    strSQL = strSQL & "PriTrkMainID,"          '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
    strSQL = strSQL & "PriTrkFeeOPID,"          '2PriTrkFeeOPID
    strSQL = strSQL & "PriTrkDetailType,"          '3分段类型,PriTrkDetailType
    strSQL = strSQL & "DtlProvinceNo,"          '4省,DtlProvinceNo
    strSQL = strSQL & "DtlCityNo,"          '5市,DtlCityNo
    strSQL = strSQL & "DtlAreaNo,"          '6区,DtlAreaNo
    strSQL = strSQL & "DtlAddr,"          '7主要乘车点或地址,DtlAddr
    strSQL = strSQL & "PriTrkDetailNote"          '8歺车Note,PriTrkDetailNote
    
    strSQL = strSQL & ") Values("
    strSQL = strSQL & lPriTrkMainID & ","          '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
    strSQL = strSQL & lPriTrkFeeOPID & ","          '2PriTrkFeeOPID
    strSQL = strSQL & lPriTrkDetailType & ","          '3分段类型,PriTrkDetailType
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlProvinceNo) & "',"          '4省,DtlProvinceNo
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlCityNo) & "',"          '5市,DtlCityNo
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlAreaNo) & "',"          '6区,DtlAreaNo
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlAddr) & "',"          '7主要乘车点或地址,DtlAddr
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriTrkDetailNote) & "'"          '8歺车Note,PriTrkDetailNote
    strSQL = strSQL & ")"

    '传回更新的SQL语句
    GetInsertSQL = strSQL
End Function
    
'将本类的内容置空
Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    '修改目前记录的缺少状况为新建状态
    lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew         '根本用不到UpdateNew，空记录无书写的意义，本指令亦可去掉
    ' These -1 values are what the key fallback in LoadFromDB, CopyFromDB and Delete tests with "<
    ' 0".
    lPriTrkDetailID = -1          '0报价单明细唯一标示符,PriTrkDetailID, 非业务定义
        lPriTrkMainID = -1          '1报价单主记录ID,PriTrkMainID, 是 AWSales.dbo.PriTrkMain 的主索引
        lPriTrkFeeOPID = -1          '2PriTrkFeeOPID
    lPriTrkDetailType = 0          '3分段类型,PriTrkDetailType
    strDtlProvinceNo = ""          '4省,DtlProvinceNo
    strDtlCityNo = ""          '5市,DtlCityNo
    strDtlAreaNo = ""          '6区,DtlAreaNo
    strDtlAddr = ""          '7主要乘车点或地址,DtlAddr
    strPriTrkDetailNote = ""          '8歺车Note,PriTrkDetailNote
    
End Sub

''' <summary>
''' Called from the constructor, so a new object starts cleared and in UpdateNew.
''' </summary>
Private Sub SetDefaultNew()
    Call ClearData(False)
End Sub

''' <summary>
''' Only a loaded object moves to Changed; a new object stays UpdateNew so it is still inserted, and
''' a locked one stays locked.
''' </summary>
Private Sub ChangeObjStatus()
    Select Case lObjStatus
        Case SysObjStatusConstants.SysObjStatus_UpdateNew
            '文件在内存,还未写到数据库
            '没有变化
        Case SysObjStatusConstants.SysObjStatus_UpdateFromDB_Changed
            '内容与数据库的不同
            '没有变化
        Case SysObjStatusConstants.SysObjStatus_UpdateFromDB
            '文件刚调入,没有变化
            lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB_Changed
        Case SysObjStatusConstants.SysObjStatus_Locked
            '文件已锁住,不允许写盘
        Case Else
    End Select
End Sub

End Class
