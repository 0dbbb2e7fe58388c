' Maps one PricePort row, a delivery port tied by PriceID to a PriceMain record, onto an object
' with new, loaded and changed state and matching INSERT, UPDATE and DELETE SQL, using the shared
' G_objService connection. After each successful insert, update or delete, UpdateToPriceMain
' rebuilds the summary strings on that PriceMain record from all PricePort rows with the same
' PriceID, joined to MTPort for names, countries and cities. GetRelatePort adds every port that
' shares a city with one of those ports. lDBPriceID keeps the PriceID last read or written, so
' when an update moves a port to another PriceMain, both the new and the old records are
' refreshed.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Public Class PricePort
Inherits SysBaseCargo


'服务于该件的对象状态变量
Private lObjStatus As SysObjStatusConstants
''' <summary>
''' Fixed messages replace this text, while the error handlers append ErrorToString() to whatever is
''' already there.
''' </summary>
Private strErrorMsg As String           '运行错误或不成功时的错误信息提示

Private lPriPortID As Integer     '0商务费用记录的唯一标示符,PriPortID, 非业务定义
Private lPriceID As Integer     '1报价单ID,PriceID, ForeignKey
''' <summary>
''' Set when a row is loaded and after each save; SaveToDB compares it with lPriceID to find the
''' PriceMain the port left. ClearData leaves it as is.
''' </summary>
Private lDBPriceID As Integer     '数据库中本记录的报价单ID
Private strDeliveryPortNo As String     '2交货地点,DeliveryPortNo
Private strDisAgentNo As String     '3代理,DisAgentNo, ForeignKey
Private strDaysNote As String     '4交货Days,DaysNote
Private strPortNote As String     '5PortNote

Public Sub New()
    Call SetDefaultNew()
End Sub

''' <summary>
''' The service is stored only when it is connected; otherwise the previous one remains and False is
''' returned.
''' </summary>
Public Function SetService(ByRef objSvc As SysServer) As Boolean
    If objSvc.DB_IsConnect() Then
        G_objService = objSvc
        SetService = True
    Else
        SetService = False
    End If
End Function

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
''' Assigning the ID does not mark the object changed; LoadFromDB() with no argument then loads that
''' row.
''' </summary>
Public Property PriPortID() As Integer     '0商务费用记录的唯一标示符,PriPortID, 非业务定义
    Get
        PriPortID = lPriPortID
    End Get
    Set(ByVal Value As Integer)
        lPriPortID = Value
    End Set
End Property
    
Public Property PriceID() As Integer     '1报价单ID,PriceID, ForeignKey
    Get
        PriceID = lPriceID
    End Get
    Set(ByVal Value As Integer)
        ' Changing PriceID on a loaded object marks it changed, and SaveToDB then refreshes both
        ' the old and the new PriceMain.
        If lPriceID <> Value Then
            lPriceID = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DeliveryPortNo() As String     '2交货地点,DeliveryPortNo
    Get
        DeliveryPortNo = strDeliveryPortNo
    End Get
    Set(ByVal Value As String)
        If strDeliveryPortNo <> Value Then
            strDeliveryPortNo = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DisAgentNo() As String     '3代理,DisAgentNo, ForeignKey
    Get
        DisAgentNo = strDisAgentNo
    End Get
    Set(ByVal Value As String)
        If strDisAgentNo <> Value Then
            strDisAgentNo = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property DaysNote() As String     '4交货Days,DaysNote
    Get
        DaysNote = strDaysNote
    End Get
    Set(ByVal Value As String)
        If strDaysNote <> Value Then
            strDaysNote = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    
Public Property PortNote() As String     '5PortNote
    Get
        PortNote = strPortNote
    End Get
    Set(ByVal Value As String)
        If strPortNote <> Value Then
            strPortNote = Value
            Call ChangeObjStatus
        End If
    End Set
End Property
    

'从数据库中调入其内容,如果应该有,则返回true,否则返回false
'最经常使用的程序
Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    '出错处理转向
    On Error GoTo err_LoadFromDB

    ' A negative argument falls back to PriPortID; if that is -1 too, False is returned with
    ' nothing changed.
    If lKey < 0 Then lKey = lPriPortID
    If lKey < 0 Then Exit Function

    LoadFromDB = False
    If G_objService.DB_IsConnect Then
        If LoadDataFromDB(lKey) Then
            lPriPortID = lKey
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
    ' A failed load resets all fields, the ID to -1 and the status to UpdateNew.
    ClearData
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
End Function

'将另一个商品从数据库中复制到本对象中,并没有写到数据库中.
Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

    If lKey < 0 Then lKey = lPriPortID

    If lKey < 0 Then
        CopyFromDB = False
    ElseIf lKey = lPriPortID And lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB Then
        '当前对象的数值是由数据库中调入且当前数据与数据库中的数据相同
        '不用调入数据库,避免占用太多网络资源
        
        '修改状态
        lPriPortID = -1
        ' The copy keeps lPriceID, so the insert done by the next SaveToDB also refreshes that
        ' PriceMain.
        lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
        
        CopyFromDB = True
    ElseIf LoadFromDB(lKey) Then
        '修改状态
        lPriPortID = -1
        lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
        CopyFromDB = True
    Else
        CopyFromDB = False
    End If

End Function
    
'如果对象状态是SaveNew,则转换成INSERT的SQL语句
'如果对象状态是Update,则转换成Update的SQL语句
'如果对象状态是其他状态,则返回错误
Public Function SaveToDB() As Boolean
    Dim strSQL As String
    ' Holds the new PriceID while lPriceID is temporarily switched to the old one.
    Dim lNewPriceID As Integer
    '出错处理转向
    On Error GoTo err_SaveToDB

    SaveToDB = False
    If G_objService.DB_IsConnect Then
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_UpdateNew
                '文件在内存,还未写到数据库
                strSQL = GetInsertSQL
                lPriPortID = G_objService.DB_GetInsertID(strSQL, False)            '新增一笔数据到数据库中
                If lPriPortID > 0 Then
                    MyClass.lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB
                    SaveToDB = True
                    ' Recorded before the refresh, so a later update of this object can tell
                    ' whether PriceID moved.
                    lDBPriceID = lPriceID
                    
                    ' Runs after the insert, so the new row is already in the SELECT it issues;
                    ' its outcome is not checked, and an error raised inside it reaches
                    ' err_SaveToDB.
                    Call UpdateToPriceMain()
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo err_SaveToDB
                End If
            Case SysObjStatusConstants.SysObjStatus_UpdateFromDB_Changed
                strSQL = GetUpdateSQL
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateFromDB
                    SaveToDB = True
                    
                    Call UpdateToPriceMain()
                    ' A port loaded with PriceID 10 and changed to 12 first refreshes PriceMain
                    ' 12; then lPriceID is set to 10 for a second refresh that drops the port from
                    ' 10, and 12 is restored.
                    If lDBPriceID <> lPriceID Then
                        lNewPriceID = lPriceID
                        lPriceID = lDBPriceID
                        Call UpdateToPriceMain()
                        lPriceID = lNewPriceID
                    End If
                    ' The database now holds the current PriceID, so the next comparison starts
                    ' from it.
                    lDBPriceID = lPriceID
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo err_SaveToDB
                End If
            Case SysObjStatusConstants.SysObjStatus_UpdateFromDB
                '文件没有变化过,因而不用写到数据库中
                SaveToDB = True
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
    SaveToDB = False
End Function
    
Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    '出错处理转向
    On Error GoTo err_Delete
    
    Dim strSQL As String
    
    If lKey < 0 Then lKey = lPriPortID

    If lKey < 0 Then
        Delete = False
        strErrorMsg = "请输入编号!"
        Exit Function
    End If

    Delete = False
    If G_objService.DB_IsConnect Then
        ' Loading first supplies the PriceID of the row being deleted for the refresh after it; if
        ' no row is found, lPriceID becomes -1 and that refresh does nothing.
        Call LoadFromDB(lKey)
        ' DELETE without FROM is accepted by SQL Server.
        strSQL = "Delete PricePort Where PriPortID= " & CStr(lKey)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew
            Delete = True
            
            ' Runs after the row is gone, so the PriceMain summaries no longer list this port.
            Call UpdateToPriceMain
        Else
            strErrorMsg = "删除数据错误!"
            GoTo err_Delete
        End If
        Delete = True
    Else
        strErrorMsg = "没有数据库联结!"
        GoTo err_Delete
    End If
    
    ' Reached only after a successful delete; the object is left cleared.
    Call ClearData
    
    Exit Function
err_Delete:
    strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
End Function

'Private                                                                         Procedures
'Private                                                                         Procedures
'Private                                                                         Procedures

'将记录从数据库中调入本类的数据成员
Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
    Dim rs As Recordset

    '出错处理转向
    On Error GoTo err_LoadDataFromDB
    
    rs = G_objService.DB_ExecSelectSQL("Select * From PricePort Where PriPortID = " & CStr(lKey), False)
    ' No matching row gives False with the fields untouched.
    If rs.EOF Then
        LoadDataFromDB = False
        rs.Close()
        
        Exit Function
    End If

    LoadDataFromDB = True

    lPriceID = G_objService.SB_MyVal(rs.Fields!PriceID.Value)               '1报价单ID,PriceID, ForeignKey
    ' Marks the PriceID currently stored in the database for the move check in SaveToDB.
    lDBPriceID = lPriceID
    strDeliveryPortNo = G_objService.SB_MyTrim(rs.Fields!DeliveryPortNo.Value)          '2交货地点,DeliveryPortNo
    strDisAgentNo = G_objService.SB_MyTrim(rs.Fields!DisAgentNo.Value)          '3代理,DisAgentNo, ForeignKey
    strDaysNote = G_objService.SB_MyTrim(rs.Fields!DaysNote.Value)          '4交货Days,DaysNote
    strPortNote = G_objService.SB_MyTrim(rs.Fields!PortNote.Value)          '5PortNote
    rs.Close()
    
    Exit Function
err_LoadDataFromDB:
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadDataFromDB = False
End Function
    
'update prepared sql
Private Function GetUpdateSQL() As String
    Dim strSQL As String

    ' Every column is rewritten, and the WHERE clause needs a loaded PriPortID.
    strSQL = "Update PricePort Set "
    strSQL = strSQL & "PriceID=" & lPriceID & ","          '1报价单ID,PriceID, ForeignKey
    strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"          '2交货地点,DeliveryPortNo
    strSQL = strSQL & "DisAgentNo='" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"          '3代理,DisAgentNo, ForeignKey
    strSQL = strSQL & "DaysNote='" & G_objService.SB_FormatSQLString(strDaysNote) & "',"          '4交货Days,DaysNote
    strSQL = strSQL & "PortNote='" & G_objService.SB_FormatSQLString(strPortNote) & "'"          '5PortNote
    strSQL = strSQL & " Where PriPortID=" & CStr(lPriPortID)
    
    '传回更新的SQL语句
    GetUpdateSQL = strSQL
End Function
    
'insert prepared SQL
Private Function GetInsertSQL() As String
    Dim strSQL As String

    ' PriPortID is not inserted; the new ID comes back from DB_GetInsertID, and both lists must
    ' keep the same column order.
    strSQL = "Insert Into PricePort ("
    strSQL = strSQL & "PriceID,"          '1报价单ID,PriceID, ForeignKey
    strSQL = strSQL & "DeliveryPortNo,"          '2交货地点,DeliveryPortNo
    strSQL = strSQL & "DisAgentNo,"          '3代理,DisAgentNo, ForeignKey
    strSQL = strSQL & "DaysNote,"          '4交货Days,DaysNote
    strSQL = strSQL & "PortNote"          '5PortNote
    
    strSQL = strSQL & ") Values("
    strSQL = strSQL & lPriceID & ","          '1报价单ID,PriceID, ForeignKey
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"          '2交货地点,DeliveryPortNo
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisAgentNo) & "',"          '3代理,DisAgentNo, ForeignKey
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDaysNote) & "',"          '4交货Days,DaysNote
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortNote) & "'"          '5PortNote
    strSQL = strSQL & ")"

    '传回更新的SQL语句
    GetInsertSQL = strSQL
End Function
    
'将本类的内容置空
Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
    '修改目前记录的缺少状况为新建状态
    lObjStatus = SysObjStatusConstants.SysObjStatus_UpdateNew         '根本用不到UpdateNew，空记录无书写的意义，本指令亦可去掉
    ' The -1 values are what the "< 0" key fallback in LoadFromDB, CopyFromDB and Delete tests
    ' for.
    lPriPortID = -1          '0商务费用记录的唯一标示符,PriPortID, 非业务定义
        lPriceID = -1          '1报价单ID,PriceID, ForeignKey
    strDeliveryPortNo = ""          '2交货地点,DeliveryPortNo
    strDisAgentNo = ""          '3代理,DisAgentNo, ForeignKey
    strDaysNote = ""          '4交货Days,DaysNote
    strPortNote = ""          '5PortNote
    
End Sub

Private Sub SetDefaultNew()
    Call ClearData()
End Sub

''' <summary>
''' Only a loaded object becomes Changed; a new one stays UpdateNew, so SaveToDB still inserts it.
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
Private Sub UpdateToPriceMain()
    '将本报价单所有交货地点的汇总信息更新到PriceMain上
    
    Dim objPriceMain As New PriceMain
    Dim rs As Recordset
    
    Dim strAllPortNos As String
    Dim strAllPortNames As String
    Dim strAllCountryNos As String
    Dim strAllRelatePortNos As String
    
    ' Starting empty means a PriceMain with no ports left gets empty summary strings written back.
    strAllPortNos = ""
    strAllPortNames = ""
    strAllCountryNos = ""
    strAllRelatePortNos = ""
    
    Call objPriceMain.SetService(G_objService)
    ' Nothing is refreshed when PriceID is 0 or less or its PriceMain cannot be loaded.
    If lPriceID > 0 Then
        If objPriceMain.LoadFromDB(lPriceID) Then
            ' *= is the SQL Server outer join operator, so ports with no MTPort entry are still
            ' listed, with empty MTPort columns.
            rs = G_objService.DB_ExecSelectSQL("Select DeliveryPortNo,MTPort.PortNameE,CityNo,CountryNo From PricePort,MTPort Where PricePort.DeliveryPortNo *= MTPort.PortNo And PriceID=" & CStr(lPriceID), False)
            Do While Not rs.EOF
                ' For ports A and B this builds "A B " and "NameA ; NameB ; ".
                strAllPortNos = strAllPortNos & G_objService.SB_MyTrim(rs.Fields!DeliveryPortNo.Value) & " "
                strAllPortNames = strAllPortNames & G_objService.SB_MyTrim(rs.Fields!PortNameE.Value) & " ; "
                ' A country code counts as present if it appears anywhere in the list text, not
                ' only as a whole entry.
                If InStr(strAllCountryNos, G_objService.SB_MyTrim(rs.Fields!CountryNo.Value)) < 1 Then
                    strAllCountryNos = strAllCountryNos & G_objService.SB_MyTrim(rs.Fields!CountryNo.Value) & " "
                End If
                
                Call GetRelatePort(strAllRelatePortNos, G_objService.SB_MyTrim(rs.Fields!CityNo.Value))
                
                rs.MoveNext()
            Loop
            rs.Close()
            
            objPriceMain.AllPortNos = strAllPortNos             '清单上包含的所有表头带来的交货地点记录中的PortNo
            objPriceMain.AllPortNames = strAllPortNames         '清单上包含的所有表头带来的交货地点记录中的PortNo的英文名称
            objPriceMain.AllCountryNos = strAllCountryNos       '清单上包含的所有表头带来的交货地点记录中的PortNo对应的国家
            objPriceMain.AllRelatePortNos = strAllRelatePortNos '清单上包含的所有表头带来的交货地点记录中的PortNo对应的城市的其他所有的相关地点，即模糊的地点（即本地点的几个优化的地点）
            
            ' The SaveToDB result is not checked, so a failed PriceMain save goes unreported by
            ' the calling method.
            Call objPriceMain.SaveToDB()
        End If
    End If


End Sub
'得到同一城市的其他相关地点，即模糊的地点（即本地点的几个优化的地点）
Private Sub GetRelatePort(ByRef strRelateAllPortNos As String, ByVal strCityNo As String)
    Dim rs As Recordset
    
    ' An empty city number skips the lookup entirely.
    If strCityNo.Length = 0 Then Exit Sub
        
    ' Returns every MTPort entry with that CityNo, including the delivery port itself.
    rs = G_objService.DB_ExecSelectSQL("Select PortNo From MTPort Where CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "'", False)
    Do While Not rs.EOF
        ' A port code is matched as a whole space-delimited entry. Each new port code is appended
        ' followed by a space.
        If InStr(" " & strRelateAllPortNos, " " & G_objService.SB_MyTrim(rs.Fields!PortNo.Value) & " ") < 1 Then
            ' With a list of "P1 " and city ports P1 and P2, " P1 " is found and only P2 is
            ' appended, giving "P1 P2 ".
            strRelateAllPortNos = strRelateAllPortNos & G_objService.SB_MyTrim(rs.Fields!PortNo.Value) & " "
        End If
                
        rs.MoveNext()
    Loop
    rs.Close()

End Sub


End Class
