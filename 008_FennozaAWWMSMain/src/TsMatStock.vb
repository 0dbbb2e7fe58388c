' Holds one TsMatStock row in memory and moves it to and from the database through G_objService,
' using SQL strings built here. LoadFromDB, SaveToDB and Delete each check the connection first,
' and CopyFromDB builds on LoadFromDB. The ObjStatus field tracks whether the row is new,
' unchanged or edited, and it picks which statement SaveToDB runs. Property setters move a Browse
' object to Edit when a value really changes. SetService must succeed before any database method
' is called, since each one reads DB_IsConnect from G_objService.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsMatStock
    Inherits CalvoBex.SysBaseCargo
    '#############################################################################################
    '变量声明区
    Private lObjStatus As SysObjStatusConstants                                         '工作状态标志
    ''' <summary>
    ''' Database methods append to this text and never reset it, so after several failures it holds
    ''' all their messages in order.
    ''' </summary>
    Private strErrorMsg As String                                                       '错误信息

    ''' <summary>
    ''' A value of -1 marks a row not yet in the table; ClearData, CopyFromDB and the failure path
    ''' of LoadFromDB set it.
    ''' </summary>
    Private lTsMatStockID As Integer                                                    '编号
    Private strMaterialNo As String
    Private strWareHouseNo As String
    Private cStockStkMax As Decimal
    Private cStockStkMin As Decimal
    Private strStockStkNote As String
    Private cStockPickMax As Decimal
    Private cStockPickMin As Decimal
    Private strStockPickNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    '#############################################################################################
    '服务程序定义区
    Public Function SetService(objSvc As SysServer) As Boolean
        ' G_objService is kept only when it reports a live connection, so a disconnected server
        ' cannot replace one already set.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '#############################################################################################
    '类的构造函数
    Public Sub New()
        ' Resetting here starts every new object in Addnew with ID -1, so a save right away
        ' inserts a row.
        SetDefaultNew()
    End Sub

    '#############################################################################################
    '公共过程定义区
    ''' <summary>
    ''' 对象(窗体)状态
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus, so callers can force any state,
            ' Copy included.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one leaves the status unchanged, and GetUpdateSQL uses the ID
    ''' as its only row selector.
    ''' </summary>
    Public Property TsMatStockID() As Integer
        Get
            Return lTsMatStockID
        End Get
        Set(value As Integer)
            lTsMatStockID = value
        End Set
    End Property
    Public Property MaterialNo() As String
        Get
            Return strMaterialNo
        End Get
        Set(value As String)
            ' The setter calls ChangeObjStatus only when the value differs, so writing back the
            ' loaded value keeps a Browse object in Browse. The same pattern is used by every data
            ' property below.
            If strMaterialNo <> value Then
                strMaterialNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(value As String)
            If strWareHouseNo <> value Then
                strWareHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockStkMax() As Decimal
        Get
            Return cStockStkMax
        End Get
        Set(value As Decimal)
            If cStockStkMax <> value Then
                cStockStkMax = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockStkMin() As Decimal
        Get
            Return cStockStkMin
        End Get
        Set(value As Decimal)
            If cStockStkMin <> value Then
                cStockStkMin = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockStkNote() As String
        Get
            Return strStockStkNote
        End Get
        Set(value As String)
            If strStockStkNote <> value Then
                strStockStkNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockPickMax() As Decimal
        Get
            Return cStockPickMax
        End Get
        Set(value As Decimal)
            If cStockPickMax <> value Then
                cStockPickMax = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockPickMin() As Decimal
        Get
            Return cStockPickMin
        End Get
        Set(value As Decimal)
            If cStockPickMin <> value Then
                cStockPickMin = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockPickNote() As String
        Get
            Return strStockPickNote
        End Get
        Set(value As String)
            If strStockPickNote <> value Then
                strStockPickNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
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

    Public Property MakingPersonNo() As String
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

    ''' <summary>
    ''' Loads the row whose key is lKey, or whose key is the current TsMatStockID when lKey is
    ''' omitted or negative. A successful load leaves the object in Browse, and any failure clears
    ''' all fields.
    ''' </summary>
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        On Error GoTo L1

        '检查是否具有可读入的编号
        If lKey < 0 Then                                                                'lKey小于0
            lKey = lTsMatStockID
        End If
        ' This is reached when the object itself has ID -1, as right after ClearData; it returns
        ' False without touching the error text.
        If lKey < 0 Then                                                                'lKey小于0
            Return False
        End If

        '通过编号读入数据
        bRet = False
        If G_objService.DB_IsConnect Then                                               '检查数据库联结
            If LoadDataFromDB(lKey) Then
                ' The ID is set only after every field has loaded, so a failed read never pairs a
                ' new key with old data.
                lTsMatStockID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else                                                                            'DB connect error
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.sysosBrowse                                  '数据状态

        Return bRet

L1:
        ' Clearing also sets the status to Addnew and the ID to -1, so a later SaveToDB would
        ' insert rather than update the stale key.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. With the object loaded as ID 42 in Browse,
    ''' CopyFromDB(42) keeps the fields, sets the ID to -1 and the status to Addnew, and the next
    ''' SaveToDB inserts a new row with a new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean

        '检查是否具有可读入的编号
        If lKey < 0 Then                                                                'lKey小于0
            lKey = lTsMatStockID
        End If
        If lKey < 0 Then                                                                'lKey小于0
            Return False
        End If

        ' The shortcut applies only in Browse, because in Edit the fields in memory no longer
        ' match row lKey, so the row is read again first.
        If lKey = lTsMatStockID And lObjStatus = SysObjStatusConstants.sysosBrowse Then '相同编号,且不是编辑状态
            lTsMatStockID = -1                                                          '设 编号=-1
            lObjStatus = SysObjStatusConstants.sysosAddnew                              '设置为  增加

            Return True
        Else                                                                            '不是相同的
            ' On failure LoadFromDB has already cleared the object, so it is left as an empty
            ' Addnew record.
            If LoadFromDB(lKey) Then                                                    '读入数据
                lTsMatStockID = -1                                                      '设 编号=-1
                lObjStatus = SysObjStatusConstants.sysosAddnew                          '设置为  增加

                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status and returns True when nothing is left to save. The
    ''' Copy status, or any status other than Addnew, Edit or Browse, falls to the error branch.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim bRet As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If G_objService.DB_IsConnect Then                                               '检查数据库联结
            Select Case lObjStatus
                Case SysObjStatusConstants.sysosAddnew                                  '增加
                    strSQL = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID. Only a value above 0 counts as
                    ' success, and the object then moves to Browse so that a second call does not
                    ' insert again.
                    lTsMatStockID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsMatStockID > 0 Then                                           '新增单成功
                        lObjStatus = SysObjStatusConstants.sysosBrowse
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.sysosEdit                                    '修改
                    strSQL = GetUpdateSQL()
                    ' The update targets the row named by lTsMatStockID, so the ID must still be
                    ' the one that was loaded.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then                '保存成功
                        lObjStatus = SysObjStatusConstants.sysosBrowse
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.sysosBrowse
                    bRet = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else                                                                            'DB connect error
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bRet

L1:
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function
    ''' <summary>
    ''' Deletes the row with key lKey, or with the current ID when lKey is omitted or negative. On
    ''' success it clears this object even when lKey named a different row.
    ''' </summary>
    Public Function Delete(Optional lKey As Integer = -1) As Boolean

        Dim strSQL As String
        Dim bRet As Boolean

        On Error GoTo L1

        '检查是否具有可读入的编号
        If lKey < 0 Then                                                                'lKey小于0
            lKey = lTsMatStockID
        End If
        If lKey < 0 Then                                                                'lKey小于0
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRet = False
        If G_objService.DB_IsConnect Then                                               '检查数据库联结
            ' The key is an Integer, so it is joined into the SQL as a number without quotes.
            strSQL = "Delete From TsMatStock Where TsMatStockID= " & lKey & vbCrLf
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then                        '删除数据
                lObjStatus = SysObjStatusConstants.sysosAddnew                          '设置为 增加
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True
        Else                                                                            'DB connect error
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Resets every field, the ID to -1 and the status to Addnew, leaving an empty object ready
        ' for a new record.
        ClearData()

        Return bRet

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '#############################################################################################
    '内部过程定义区
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        Dim strSQL As String
        Dim db_ReadRes As ADODB.Recordset

        On Error GoTo L0

        '数据库存取过程定义
        strSQL = "select * from TsMatStock Where TsMatStockID = " & lKey
        db_ReadRes = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' With no match the recordset is closed and False is returned, and the fields keep their
        ' previous values.
        If db_ReadRes.EOF Then
            LoadDataFromDB = False
            db_ReadRes.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        With db_ReadRes                                                                 '显示全部Record
            ' Numeric and date columns are converted through SB_MyVal and DB_MyDate, and text
            ' columns through SB_MyTrim, before assignment.
            lTsMatStockID = G_objService.SB_MyVal(.Fields("TsMatStockID").Value)
            strMaterialNo = G_objService.SB_MyTrim(.Fields("MaterialNo").Value)
            strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)
            cStockStkMax = G_objService.SB_MyVal(.Fields("StockStkMax").Value)
            cStockStkMin = G_objService.SB_MyVal(.Fields("StockStkMin").Value)
            strStockStkNote = G_objService.SB_MyTrim(.Fields("StockStkNote").Value)
            cStockPickMax = G_objService.SB_MyVal(.Fields("StockPickMax").Value)
            cStockPickMin = G_objService.SB_MyVal(.Fields("StockPickMin").Value)
            strStockPickNote = G_objService.SB_MyTrim(.Fields("StockPickNote").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
        End With

        db_ReadRes.Close()
        Return True


L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only when it was opened, since the error may occur before
        ' DB_ExecSelectSQL returns one.
        If Not db_ReadRes Is Nothing AndAlso db_ReadRes.State = ADODB.ObjectStateEnum.adStateOpen Then db_ReadRes.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds a single-row UPDATE over all ten data columns keyed by lTsMatStockID. Text values are
    ''' passed through SB_FormatSQLString before they are placed inside quotes.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsMatStock Set "
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "StockStkMax='" & cStockStkMax & "',"
        strSQL = strSQL & "StockStkMin='" & cStockStkMin & "',"
        strSQL = strSQL & "StockStkNote='" & G_objService.SB_FormatSQLString(strStockStkNote) & "',"
        ' The pick limits are joined without quotes, whereas the stock limits above are wrapped in
        ' quotes.
        strSQL = strSQL & "StockPickMax=" & cStockPickMax & ","
        strSQL = strSQL & "StockPickMin=" & cStockPickMin & ","
        strSQL = strSQL & "StockPickNote='" & G_objService.SB_FormatSQLString(strStockPickNote) & "',"
        ' The date is written as yyyy-MM-dd HH:mm:ss, for example 2 p.m. becomes 14:00:00, so the
        ' text does not depend on regional date settings.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & " Where TsMatStockID=" & lTsMatStockID

        Return strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT whose value list must stay in the same order as its column list.
    ''' TsMatStockID is left out because SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsMatStock ("
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "StockStkMax,"
        strSQL = strSQL & "StockStkMin,"
        strSQL = strSQL & "StockStkNote,"
        strSQL = strSQL & "StockPickMax,"
        strSQL = strSQL & "StockPickMin,"
        strSQL = strSQL & "StockPickNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & cStockStkMax & "',"
        strSQL = strSQL & "'" & cStockStkMin & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockStkNote) & "',"
        strSQL = strSQL & cStockPickMax & ","
        strSQL = strSQL & cStockPickMin & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockPickNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an empty new record. Fields are assigned directly, so ChangeObjStatus
    ''' does not run and the status stays Addnew.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.sysosAddnew                                  '状态
        lTsMatStockID = -1                                                              '编号
        strMaterialNo = ""
        strWareHouseNo = ""
        cStockStkMax = 0
        cStockStkMin = 0
        strStockStkNote = ""
        cStockPickMax = 0
        cStockPickMin = 0
        strStockPickNote = ""
        ' The string is converted implicitly to a Date, giving a fixed default that GetInsertSQL
        ' writes out unchanged if MakingDate is never set.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""

    End Sub
    Private Sub SetDefaultNew()

        ClearData()

    End Sub
    ''' <summary>
    ''' Only Browse moves to Edit. Addnew stays Addnew so SaveToDB still inserts, Edit needs no
    ''' change, and Copy is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.sysosAddnew                                      '增加
            Case SysObjStatusConstants.sysosEdit                                        '修改
            Case SysObjStatusConstants.sysosBrowse                                      '直接修改
                lObjStatus = SysObjStatusConstants.sysosEdit
            Case SysObjStatusConstants.sysosCopy                                        '复制
        End Select
    End Sub

End Class
