' Holds one row of the SvcOrderQuantity table in memory: piece counts, tonnage, volume, packaging
' and cargo names. It reads, inserts, updates and deletes that row through the connection object
' G_objService, which SetService installs and every database method uses. The private status field
' drives saving: a load sets SOS_Normal, any change through a data property setter turns
' SOS_Normal into SOS_Modify, and SaveToDB picks an insert, an update or nothing from that status.
' After an insert the new ID can be tied to an order bill through modOrderBill.GetSetIDsString.
' The public database methods report failure by returning False and adding text to ErrorMessage,
' since their runtime errors are caught by On Error handlers.
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex
Imports AWTruckMain

''' <summary>
''' G_objService is not declared in this class. SetService only replaces it with a connection that
''' reports DB_IsConnect.
''' </summary>
Public Class SvcOrderQuantity

    Inherits SysBaseCargo

    ''' <summary>
    ''' The constructor's ClearData starts this at SOS_ToBeNew. A successful load or save sets
    ''' SOS_Normal, ChangeObjStatus sets SOS_Modify, CopyFromDB sets SOS_ToBeCopy, and Delete and
    ''' ClearData set SOS_ToBeNew.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '状态
    ''' <summary>
    ''' Failure paths either assign a fixed message and then append ErrorToString(), or only append.
    ''' No method here resets it, so text from an earlier failure can stay in front of a later one.
    ''' </summary>
    Private strErrorMsg As String   '错误消息
    ''' <summary>
    ''' A value of -1 means the object has no row yet. ClearData and CopyFromDB set it, and SaveToDB
    ''' fills it from DB_GetInsertID, because the INSERT column list leaves this column out.
    ''' </summary>
    Private lOrderQuantityID As Integer   '自动编号

    'Property Definitions
    Private lQuantityCount As Integer   '件数  
    Private lConQtyCount As Integer   '装货件数  
    Private cWeightCount As Decimal   '吨数
    Private cVolumnCount As Decimal   '体积
    Private strPackage As String
    Private strCargoNameC As String
    Private strCargoNameNo As String
    Private cFeeWeightCount As Decimal    '计费吨  
    Private strPackageNo As String        		    '单位编码(编码表MasCommCode(约束：暂定枚举的CommCode) CommCodeType = 8)		
    Private cNewWtCount As Decimal    '计费吨  
    Private lCargoType As Integer  '货物类型  (0:普通货 1:危化品)  

    '*********************************************************************
    '功    能:构建函数
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Sub New()
        ' A new object starts empty, with ID -1 and status SOS_ToBeNew.
        SetDefaultNew()
    End Sub

    '*********************************************************************
    '功    能:设置对象
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        ' A disconnected argument returns False and leaves the previous G_objService in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '*********************************************************************
    '功    能:属性定义 对象的状态
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The status is assigned directly, without ChangeObjStatus. No method in this class
            ' sets SOS_ToBeInsert, so setting it here is what lets SaveToDB insert a new or copied
            ' object.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '*********************************************************************
    '功    能:属性定义 错误消息
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '*********************************************************************
    '功    能:属性定义 自动编号
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Property OrderQuantityID() As Integer
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not flag a modification. It only changes which row a
            ' default-key LoadFromDB, CopyFromDB or Delete acts on, and which row the UPDATE's
            ' WHERE clause targets.
            lOrderQuantityID = Value
        End Set
    End Property
    Public Property QuantityCount() As Integer

        Get
            Return lQuantityCount

        End Get

        Set(ByVal Value As Integer)
            ' The inequality check stops a write of the same value from moving a loaded object to
            ' SOS_Modify, so a later SaveToDB stays a no-op. Every data setter below follows this
            ' pattern.
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '件数  

    Public Property ConQtyCount() As Integer

        Get
            Return lConQtyCount

        End Get

        Set(ByVal Value As Integer)
            If lConQtyCount <> Value Then
                lConQtyCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '装货件数  

    Public Property WeightCount() As Decimal

        Get
            Return cWeightCount

        End Get

        Set(ByVal Value As Decimal)
            If cWeightCount <> Value Then
                cWeightCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property VolumnCount() As Decimal

        Get
            Return cVolumnCount

        End Get

        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property Package() As String

        Get
            Return strPackage

        End Get

        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so writing "" to a cleared text
            ' field does not flag a change.
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property CargoNameC() As String

        Get
            Return strCargoNameC

        End Get

        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property CargoNameNo() As String

        Get
            Return strCargoNameNo

        End Get

        Set(ByVal Value As String)
            If strCargoNameNo <> Value Then
                strCargoNameNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property


    Public Property FeeWeightCount() As Decimal

        Get
            Return cFeeWeightCount

        End Get

        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '计费吨  

    Public Property PackageNo() As String

        Get
            Return strPackageNo

        End Get

        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '单位编码(编码表MasCommCode(约束：暂定枚举的CommCode) CommCodeType = 8)		

    Public Property NewWtCount() As Decimal

        Get
            Return cNewWtCount

        End Get

        Set(ByVal Value As Decimal)
            If cNewWtCount <> Value Then
                cNewWtCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '计费吨  

    Public Property CargoType() As Integer

        Get
            Return lCargoType

        End Get

        Set(ByVal Value As Integer)
            If lCargoType <> Value Then
                lCargoType = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '货物类型  (0:普通货 1:危化品)  

    '*********************************************************************
    '功    能:  从数据库中读取
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A runtime error, a missing row and a lost connection all end at L1. There ClearData
        ' resets the object to a blank new one.
        On Error GoTo L1

        LoadFromDB = False
        ' The default -1 means reload this object's own row. After ClearData the ID is also -1, so
        ' the call returns False at once, with data and error text untouched.
        If lKey < 0 Then
            lKey = lOrderQuantityID
        End If

        If lKey < 0 Then Exit Function


        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The key is adopted only after LoadDataFromDB has read every field. Any failure
                ' before that reaches L1 and is wiped.
                lOrderQuantityID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes Normal only after a successful read, so later setter changes turn it
        ' into SOS_Modify and SaveToDB will update.
        lObjStatus = SysObjStatusConstants.SOS_Normal
        Exit Function
L1:

        ' Because it clears the object, a failed load also discards unsaved edits made before the
        ' call.
        ClearData()

        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False


    End Function

    '*********************************************************************
    '功    能:从数据库中复制一份到一个对象中
    '编写日期:2006-12-12 17:23:34
    '备    注:需要先new一个对象才可以使用
    '*********************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        CopyFromDB = False
        If lKey < 0 Then
            lKey = lOrderQuantityID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        ' This is a shortcut for an unmodified object that already holds row lKey: it keeps its
        ' values and only drops its key. Example: after loading row 42, CopyFromDB() resolves lKey
        ' to 42, finds SOS_Normal, and sets ID -1 and SOS_ToBeCopy without a query. The same
        ' object in SOS_Modify instead reloads row 42 below, losing its edits.
        If lKey = lOrderQuantityID And lObjStatus = SysObjStatusConstants.SOS_Normal Then
            lOrderQuantityID = -1
            lObjStatus = SysObjStatusConstants.SOS_ToBeCopy
            CopyFromDB = True
            Exit Function
        End If

        CopyFromDB = LoadFromDB(lKey)

        ' On failure LoadFromDB has already cleared the object, so only success needs the key
        ' detached.
        If CopyFromDB = True Then
            lOrderQuantityID = -1
            lObjStatus = SysObjStatusConstants.SOS_ToBeCopy
        End If
    End Function

    '*********************************************************************
    '功    能: 写入数据库
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer, ByVal lQtyType As Integer) As Boolean

        Dim strSQL As String

        On Error GoTo L1

        SaveToDB = False

        If G_objService.DB_IsConnect = True Then
            ' SOS_ToBeNew and SOS_ToBeCopy fall to Case Else. A fresh or copied object must have
            ' ObjStatus set to SOS_ToBeInsert before it can be saved.
            Select Case lObjStatus
                Case SysObjStatusConstants.SOS_ToBeInsert
                    ' ConvertData runs before the statement is built, so a Package name looked up
                    ' from PackageNo is written in the same INSERT.
                    ConvertData()
                    strSQL = GetInsertSQL()
                    lOrderQuantityID = G_objService.DB_GetInsertID(strSQL)
                    ' An ID of zero or less from DB_GetInsertID counts as a failed insert.
                    If lOrderQuantityID > 0 Then
                        lObjStatus = SysObjStatusConstants.SOS_Normal
                        SaveToDB = True

                        strSQL = ""

                        ' A negative lFromType saves the row without linking it to a bill.
                        ' lQtyType 0 links it as SOBC_Qty and 1 as SOBC_NewQty; any other value
                        ' leaves strSQL empty, so the link step is skipped.
                        If lFromType >= 0 Then
                            Select Case lQtyType
                                Case 0
                                    strSQL = modOrderBill.GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SOBC_Qty, lBillKey, lOrderQuantityID)
                                Case 1
                                    strSQL = modOrderBill.GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SOBC_NewQty, lBillKey, lOrderQuantityID)
                            End Select

                            If strSQL <> "" Then
                                ' By now the row exists, the ID is set and the status is
                                ' SOS_Normal. A failed link only changes the return value to
                                ' False, so a repeated call takes the Normal branch.
                                If Not G_objService.DB_ExecUpdateSQL(strSQL) Then
                                    strErrorMsg = "关联单据错误!"
                                    GoTo L1
                                End If
                            End If

                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SOS_Modify
                    ' Same ConvertData step as the insert path, so a changed PackageNo with an
                    ' empty Package gets its name before the UPDATE is built.
                    ConvertData()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = SysObjStatusConstants.SOS_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so no SQL is run.
                Case SysObjStatusConstants.SOS_Normal
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False

    End Function

    '*********************************************************************
    '功    能: 从数据库中删除一个对象
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String

        On Error GoTo L1

        Delete = False

        ' Same key fallback as LoadFromDB.
        If lKey < 0 Then
            lKey = lOrderQuantityID
        End If

        ' Unlike the other failure paths, this message replaces earlier error text instead of
        ' appending to it.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' lKey may name any row, not just this object's own. On success ClearData below resets
            ' this object either way.
            strSQL = "Delete SvcOrderQuantity Where OrderQuantityID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                lObjStatus = SysObjStatusConstants.SOS_ToBeNew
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
        ' Besides the status already set, this also resets the ID to -1 and empties every field.
        ClearData()
        Exit Function
L1:

        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False

    End Function

    '*********************************************************************
    '功    能:从数据库取数据
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim objData As Recordset
        Dim strSQL As String

        On Error GoTo L0

        LoadDataFromDB = False
        ' The integer key is concatenated straight into the statement, so no quoting is needed.
        strSQL = "Select * From SvcOrderQuantity Where OrderQuantityID = " & lKey

        objData = G_objService.DB_ExecSelectSQL(strSQL)

        With objData
            ' With no row for the key, the recordset is closed and False returned. LoadFromDB
            ' turns that into a cleared object.
            If .EOF = True Then
                .Close()
                LoadDataFromDB = False
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Columns are read by name, so each must exist in SvcOrderQuantity. Numbers pass
            ' through SB_MyVal and text through SB_MyTrim before assignment.
            lQuantityCount = G_objService.SB_MyVal(.Fields("QuantityCount").Value)

            lConQtyCount = G_objService.SB_MyVal(.Fields("ConQtyCount").Value)

            cWeightCount = G_objService.SB_MyVal(.Fields("WeightCount").Value)

            cVolumnCount = G_objService.SB_MyVal(.Fields("VolumnCount").Value)

            strPackage = G_objService.SB_MyTrim(.Fields("Package").Value)

            strCargoNameC = G_objService.SB_MyTrim(.Fields("CargoNameC").Value)

            strCargoNameNo = G_objService.SB_MyTrim(.Fields("CargoNameNo").Value)

            cFeeWeightCount = G_objService.SB_MyVal(.Fields("FeeWeightCount").Value)

            strPackageNo = G_objService.SB_MyTrim(.Fields("PackageNo").Value)

            cNewWtCount = G_objService.SB_MyVal(.Fields("NewWtCount").Value)

            lCargoType = G_objService.SB_MyVal(.Fields("CargoType").Value)

            .Close()
        End With
        Exit Function

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' objData is still Nothing if the query itself failed, so the check avoids a second error
        ' while closing.
        If Not objData Is Nothing AndAlso objData.State <> ObjectStateEnum.adStateClosed Then objData.Close()
        Return False
    End Function

    '*********************************************************************
    '功    能:构建更新数据库的语句
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Every column is rewritten, not just changed ones. Text goes through SB_FormatSQLString
        ' inside single quotes, and numbers are concatenated bare.
        strSQL = "Update SvcOrderQuantity Set "

        strSQL = strSQL & "QuantityCount=" & lQuantityCount & ","

        strSQL = strSQL & "ConQtyCount=" & lConQtyCount & ","

        strSQL = strSQL & "WeightCount=" & cWeightCount & ","

        strSQL = strSQL & "VolumnCount=" & cVolumnCount & ","

        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"

        strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"

        strSQL = strSQL & "CargoNameNo='" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"

        strSQL = strSQL & "FeeWeightCount=" & cFeeWeightCount & ","

        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"

        strSQL = strSQL & "NewWtCount=" & cNewWtCount & ","

        ' The last column has no trailing comma before the WHERE clause. An added column must keep
        ' commas on all pairs but the last.
        strSQL = strSQL & "CargoType=" & lCargoType & ""


        ' The row is chosen by the key held now, so changing OrderQuantityID before saving
        ' redirects the update.
        strSQL = strSQL & " Where OrderQuantityID=" & lOrderQuantityID

        GetUpdateSQL = strSQL

    End Function

    '*********************************************************************
    '功    能:构建插入数据库的语句
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        ' The column list and the value list below must stay in the same order, 11 entries each.
        ' OrderQuantityID is left out because SaveToDB takes it back from DB_GetInsertID.
        strSQL = "Insert Into SvcOrderQuantity ("

        strSQL = strSQL + "QuantityCount,"

        strSQL = strSQL + "ConQtyCount,"

        strSQL = strSQL + "WeightCount,"

        strSQL = strSQL + "VolumnCount,"

        strSQL = strSQL + "Package,"

        strSQL = strSQL + "CargoNameC,"

        strSQL = strSQL + "CargoNameNo,"

        strSQL = strSQL + "FeeWeightCount,"

        strSQL = strSQL + "PackageNo,"

        strSQL = strSQL + "NewWtCount,"

        strSQL = strSQL + "CargoType"

        strSQL = strSQL + ") Values("

        strSQL = strSQL & lQuantityCount & ","

        strSQL = strSQL & lConQtyCount & ","

        strSQL = strSQL & cWeightCount & ","

        strSQL = strSQL & cVolumnCount & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"

        strSQL = strSQL & cFeeWeightCount & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"

        strSQL = strSQL & cNewWtCount & ","

        ' The last value ends without a comma so the closing bracket completes the statement.
        strSQL = strSQL & "" & lCargoType & ""

        strSQL = strSQL + ")"

        GetInsertSQL = strSQL

    End Function

    '*********************************************************************
    '功    能:清除所有数据
    '入口参数:bCopy-是否清除所有数据 (False-是  True-否)            
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' With bCopy True the cargo fields are kept. Example: on a row with WeightCount 2.5 and
        ' QuantityCount 5, ClearData(True) keeps 2.5 and the names, but the count still becomes 0,
        ' the ID -1 and the status SOS_ToBeNew.
        If bCopy = False Then
            strPackage = ""
            strCargoNameC = ""
            strCargoNameNo = ""
            lQuantityCount = Nothing
            lConQtyCount = Nothing
            cWeightCount = Nothing
            cVolumnCount = Nothing
            cFeeWeightCount = Nothing
            strPackageNo = ""
            cNewWtCount = Nothing
            lCargoType = Nothing
        End If

        ' This runs for both values of bCopy, so the piece count is the one cargo field a
        ' keep-data clear still resets.
        lQuantityCount = 0

        lObjStatus = SysObjStatusConstants.SOS_ToBeNew

        lOrderQuantityID = -1

    End Sub

    '*********************************************************************
    '功    能:将对象设置成缺省新增状态
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Private Sub SetDefaultNew()

        ' The constructor's start state is exactly ClearData's full reset.
        ClearData()

    End Sub

    '*********************************************************************
    '功    能:如果当前是修改状态则变成缺省新增状态
    '编写日期:2006-12-12 17:23:34
    '*********************************************************************
    Private Sub ChangeObjStatus()

        ' Only SOS_Normal changes. New, copied, already modified and to-be-deleted objects keep
        ' their status, so editing an unsaved object never makes SaveToDB try an update.
        Select Case lObjStatus
            Case SysObjStatusConstants.SOS_ToBeNew, SysObjStatusConstants.SOS_ToBeCopy
            Case SysObjStatusConstants.SOS_Modify
            Case SysObjStatusConstants.SOS_Normal

                lObjStatus = SysObjStatusConstants.SOS_Modify

            Case SysObjStatusConstants.SOS_ToBeDelete
        End Select

    End Sub

    ''' <summary>
    ''' SaveToDB calls this before building either statement. It can change Package without going
    ''' through ChangeObjStatus.
    ''' </summary>
    Private Sub ConvertData()

        ' The name is looked up only when a code is set and the name is empty, so an existing
        ' name is kept even if the code has changed. Len counts a Nothing name as empty.
        If Len(strPackageNo) > 0 And Len(strPackage) = 0 Then
            strPackage = G_objService.MT_GetFieldContent(MaintainTypeConstants.MTC_Package, strPackageNo)
        End If

    End Sub

End Class
