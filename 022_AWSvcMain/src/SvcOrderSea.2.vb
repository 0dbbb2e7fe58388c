' Holds one row of the SvcOrderSea table in memory: container count, container types, seal and
' container codes, the release period dates, the loaded-or-empty flag and a relocation place with
' its note. It reads, inserts, updates and deletes that row through G_objService, which SetService
' installs. It keeps the same status cycle as SvcOrderQuantity: a load gives SOS_Normal, changing
' a data property turns Normal into SOS_Modify, and CopyFromDB detaches the key so the values can
' be inserted as a new row. SaveToDB picks the statement from the status, and after an insert it
' links the new ID to the bill through modOrderBill.GetSetIDsString with SOBC_SeaInfo. The public
' database methods return False and add text to ErrorMessage on failure.
Imports CalvoBex.SysConst
Imports CalvoBex
Imports AWTruckMain
Imports ADODB

''' <summary>
''' G_objService is not declared in this class, and every database method below goes through it.
''' </summary>
Public Class SvcOrderSea

    Inherits SysBaseCargo

    ''' <summary>
    ''' The status starts at SOS_ToBeNew from ClearData and is moved by load, save, copy, delete,
    ''' the ObjStatus setter and ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '状态
    ''' <summary>
    ''' No method here resets this text. Failure paths either replace it with a fixed message and
    ''' then append ErrorToString(), or only append.
    ''' </summary>
    Private strErrorMsg As String   '错误消息
    ''' <summary>
    ''' A value of -1 means the object has no row. It is excluded from INSERT and filled by SaveToDB
    ''' from DB_GetInsertID.
    ''' </summary>
    Private lOrderSeaID As Integer   '自动编号
    Private lContainerCount As Integer   '柜量  
    Private strAllContainerChar As String        		'柜型  
    Private strAllSealCode As String        		'封条号  
    Private strAllContainerCode As String        		'柜号  
    Private strSeaConNote As String        		'提箱提单号  
    ''' <summary>
    ''' ClearData sets both release dates to 1900-01-01, and they are always written with a time
    ''' part in SQL.
    ''' </summary>
    Private dtArgFromDate As Date   '放行期限起  
    Private dtArgToDate As Date   '放行期限止  (日期到天)  
    ''' <summary>
    ''' ClearData sets this to 0, which is outside the two listed values.
    ''' </summary>
    Private lStatusContainerType As Integer   '空重柜属性  (1、重柜 2、空柜)  
    Private strArgLocation As String        		'再装位置  
    Private strArgNote As String        		'再装位置备注  


    '*********************************************************************
    '功    能:构建函数
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Sub New()
        ' A new object starts with ID -1, status SOS_ToBeNew and default values.
        SetDefaultNew()
    End Sub

    '*********************************************************************
    '功    能:设置对象
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        ' A disconnected argument leaves the previous G_objService unchanged and returns False.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '*********************************************************************
    '功    能:属性定义 对象的状态
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' This is a direct assignment with no ChangeObjStatus call. SaveToDB inserts only when
            ' the status is SOS_ToBeInsert, which only this setter can set.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '*********************************************************************
    '功    能:属性定义 错误消息
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '*********************************************************************
    '功    能:属性定义 自动编号
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Property OrderSeaID() As Integer
        Get
            Return lOrderSeaID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key flags no modification. It only redirects default-key loads, copies
            ' and deletes, and the UPDATE's WHERE clause.
            lOrderSeaID = Value
        End Set
    End Property
    Public Property ContainerCount() As Integer

        Get
            Return lContainerCount

        End Get

        Set(ByVal Value As Integer)
            ' The equality guard keeps a write of the current value from turning a loaded object
            ' into SOS_Modify. The other data setters work the same way.
            If lContainerCount <> Value Then
                lContainerCount = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '柜量  

    Public Property AllContainerChar() As String

        Get
            Return strAllContainerChar

        End Get

        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so clearing an already empty
            ' text does not flag a change.
            If strAllContainerChar <> Value Then
                strAllContainerChar = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '柜型  

    Public Property AllSealCode() As String

        Get
            Return strAllSealCode

        End Get

        Set(ByVal Value As String)
            If strAllSealCode <> Value Then
                strAllSealCode = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '封条号  

    Public Property AllContainerCode() As String

        Get
            Return strAllContainerCode

        End Get

        Set(ByVal Value As String)
            If strAllContainerCode <> Value Then
                strAllContainerCode = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '柜号  

    Public Property SeaConNote() As String

        Get
            Return strSeaConNote

        End Get

        Set(ByVal Value As String)
            If strSeaConNote <> Value Then
                strSeaConNote = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '提箱提单号  

    Public Property ArgFromDate() As Date

        Get
            Return dtArgFromDate

        End Get

        Set(ByVal Value As Date)
            ' Dates compare to the tick, so setting the same day with a different time still
            ' counts as a change.
            If dtArgFromDate <> Value Then
                dtArgFromDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '放行期限起  

    Public Property ArgToDate() As Date

        Get
            Return dtArgToDate

        End Get

        Set(ByVal Value As Date)
            If dtArgToDate <> Value Then
                dtArgToDate = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '放行期限止  (日期到天)  
    Public Property StatusContainerType() As Integer

        Get
            Return lStatusContainerType

        End Get

        Set(ByVal Value As Integer)
            If lStatusContainerType <> Value Then
                lStatusContainerType = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '空重柜属性  1、重柜 2、空柜  

    Public Property ArgLocation() As String

        Get
            Return strArgLocation

        End Get

        Set(ByVal Value As String)
            If strArgLocation <> Value Then
                strArgLocation = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '再装位置  

    Public Property ArgNote() As String

        Get
            Return strArgNote

        End Get

        Set(ByVal Value As String)
            If strArgNote <> Value Then
                strArgNote = Value
                ChangeObjStatus()

            End If

        End Set
    End Property

    '再装位置备注  

    '*********************************************************************
    '功    能:  从数据库中读取
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Errors, a missing row and a lost connection all reach L1, which resets the object to a
        ' blank new one.
        On Error GoTo L1

        LoadFromDB = False
        ' The default -1 means use the object's own key. If that is also -1, the call returns
        ' False without a query or an error message.
        If lKey < 0 Then
            lKey = lOrderSeaID
        End If

        If lKey < 0 Then Exit Function


        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The key is taken only after all fields were read successfully.
                lOrderSeaID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.SOS_Normal
        Exit Function
L1:

        ' A failed load therefore also throws away any unsaved edits.
        ClearData()

        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False


    End Function

    '*********************************************************************
    '功    能:从数据库中复制一份到一个对象中
    '编写日期:2006-12-12 17:23:35
    '备    注:需要先new一个对象才可以使用
    '*********************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        CopyFromDB = False
        If lKey < 0 Then
            lKey = lOrderSeaID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        ' An unmodified object already holding row lKey keeps its values and just drops its key.
        ' Example: after loading row 7, CopyFromDB(7) sets ID -1 and SOS_ToBeCopy with no query,
        ' while a modified one reloads row 7 below and loses its edits.
        If lKey = lOrderSeaID And lObjStatus = SysObjStatusConstants.SOS_Normal Then
            lOrderSeaID = -1
            lObjStatus = SysObjStatusConstants.SOS_ToBeCopy
            CopyFromDB = True
            Exit Function
        End If

        ' If this fails, LoadFromDB has already cleared the object and the key stays -1.
        CopyFromDB = LoadFromDB(lKey)

        If CopyFromDB = True Then
            lOrderSeaID = -1
            lObjStatus = SysObjStatusConstants.SOS_ToBeCopy
        End If
    End Function

    '*********************************************************************
    '功    能: 写入数据库
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean

        Dim strSQL As String

        On Error GoTo L1

        SaveToDB = False

        If G_objService.DB_IsConnect = True Then
            ' SOS_ToBeNew and SOS_ToBeCopy fall to Case Else, so ObjStatus must be set to
            ' SOS_ToBeInsert before a new or copied object can be saved.
            Select Case lObjStatus
                Case SysObjStatusConstants.SOS_ToBeInsert
                    strSQL = GetInsertSQL()
                    lOrderSeaID = G_objService.DB_GetInsertID(strSQL)
                    ' A returned ID of zero or less is handled as a failed insert.
                    If lOrderSeaID > 0 Then
                        lObjStatus = SysObjStatusConstants.SOS_Normal
                        SaveToDB = True

                        ' Unlike the quantity object, there is no lFromType check here: every
                        ' successful insert is linked, whatever lFromType holds.
                        If Not G_objService.DB_ExecUpdateSQL(modOrderBill.GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SOBC_SeaInfo, _
                                                                lBillKey, lOrderSeaID)) Then
                            ' The row is already inserted and the status is SOS_Normal, so a link
                            ' failure only makes the return value False.
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SOS_Modify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = SysObjStatusConstants.SOS_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged object runs no SQL and reports success.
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
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String

        On Error GoTo L1

        Delete = False

        If lKey < 0 Then
            lKey = lOrderSeaID
        End If

        If lKey < 0 Then
            Delete = False
            ' This message replaces earlier error text, while the other failures append to it.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then
            ' Any row can be deleted by key. On success the object is cleared afterwards even if
            ' lKey was not its own ID.
            strSQL = "Delete SvcOrderSea Where OrderSeaID= " & lKey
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
        ' This resets the key to -1 and empties every field after the status was set to
        ' SOS_ToBeNew.
        ClearData()
        Exit Function
L1:

        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False

    End Function

    '*********************************************************************
    '功    能:从数据库取数据
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim objData As Recordset
        Dim strSQL As String

        On Error GoTo L0

        LoadDataFromDB = False
        strSQL = "Select * From SvcOrderSea Where OrderSeaID = " & lKey

        objData = G_objService.DB_ExecSelectSQL(strSQL)

        With objData
            ' A missing row closes the recordset and returns False, which LoadFromDB turns into a
            ' cleared object.
            If .EOF = True Then
                .Close()
                LoadDataFromDB = False
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Columns are read by name: numbers through SB_MyVal, text through SB_MyTrim and dates
            ' through DB_MyDate.
            lContainerCount = G_objService.SB_MyVal(.Fields("ContainerCount").Value)

            strAllContainerChar = G_objService.SB_MyTrim(.Fields("AllContainerChar").Value)

            strAllSealCode = G_objService.SB_MyTrim(.Fields("AllSealCode").Value)

            strAllContainerCode = G_objService.SB_MyTrim(.Fields("AllContainerCode").Value)

            strSeaConNote = G_objService.SB_MyTrim(.Fields("SeaConNote").Value)

            dtArgFromDate = G_objService.DB_MyDate(.Fields("ArgFromDate").Value)

            dtArgToDate = G_objService.DB_MyDate(.Fields("ArgToDate").Value)

            lStatusContainerType = G_objService.SB_MyVal(.Fields("StatusContainerType").Value)

            strArgLocation = G_objService.SB_MyTrim(.Fields("ArgLocation").Value)

            strArgNote = G_objService.SB_MyTrim(.Fields("ArgNote").Value)

            .Close()
        End With
        Exit Function

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' objData stays Nothing when the query itself raised the error, so the guard prevents a
        ' second error on Close.
        If Not objData Is Nothing AndAlso objData.State <> ObjectStateEnum.adStateClosed Then objData.Close()
        Return False
    End Function

    '*********************************************************************
    '功    能:构建更新数据库的语句
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        CheckData()

        ' All 10 data columns are rewritten on each update. Text goes through SB_FormatSQLString
        ' inside quotes.
        strSQL = "Update SvcOrderSea Set "

        strSQL = strSQL & "ContainerCount=" & lContainerCount & ","

        strSQL = strSQL & "AllContainerChar='" & G_objService.SB_FormatSQLString(strAllContainerChar) & "',"

        strSQL = strSQL & "AllSealCode='" & G_objService.SB_FormatSQLString(strAllSealCode) & "',"

        strSQL = strSQL & "AllContainerCode='" & G_objService.SB_FormatSQLString(strAllContainerCode) & "',"

        strSQL = strSQL & "SeaConNote='" & G_objService.SB_FormatSQLString(strSeaConNote) & "',"

        ' Dates go out as quoted text with a 24-hour time, so the ClearData default is written as
        ' 1900-01-01 at midnight.
        strSQL = strSQL & "ArgFromDate='" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "ArgToDate='" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "StatusContainerType=" & lStatusContainerType & ","

        strSQL = strSQL & "ArgLocation='" & G_objService.SB_FormatSQLString(strArgLocation) & "',"

        ' The last pair has no comma before the WHERE clause, so any added column must keep that
        ' rule.
        strSQL = strSQL & "ArgNote='" & G_objService.SB_FormatSQLString(strArgNote) & "'"


        ' The target row is whatever key is held now, so changing OrderSeaID before saving
        ' redirects the update.
        strSQL = strSQL & " Where OrderSeaID=" & lOrderSeaID

        GetUpdateSQL = strSQL

    End Function

    '*********************************************************************
    '功    能:构建插入数据库的语句
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        CheckData()

        ' The 10 names here and the 10 values below must stay in the same order. OrderSeaID is
        ' left to DB_GetInsertID.
        strSQL = "Insert Into SvcOrderSea ("

        strSQL = strSQL + "ContainerCount,"

        strSQL = strSQL + "AllContainerChar,"

        strSQL = strSQL + "AllSealCode,"

        strSQL = strSQL + "AllContainerCode,"

        strSQL = strSQL + "SeaConNote,"

        strSQL = strSQL + "ArgFromDate,"

        strSQL = strSQL + "ArgToDate,"

        strSQL = strSQL + "StatusContainerType,"

        strSQL = strSQL + "ArgLocation,"

        strSQL = strSQL + "ArgNote"

        strSQL = strSQL + ") Values("

        strSQL = strSQL & lContainerCount & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerChar) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllSealCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllContainerCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSeaConNote) & "',"

        strSQL = strSQL & "'" & Format(dtArgFromDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & Format(dtArgToDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & lStatusContainerType & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArgLocation) & "',"

        ' The last value ends without a comma so the closing bracket completes the statement.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArgNote) & "'"

        strSQL = strSQL + ")"

        GetInsertSQL = strSQL

    End Function

    '*********************************************************************
    '功    能:清除所有数据
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' The bCopy argument is not read here, so every call resets the status, the key and all
        ' fields.
        lObjStatus = SysObjStatusConstants.SOS_ToBeNew

        lOrderSeaID = -1

        lContainerCount = Nothing

        strAllContainerChar = ""

        strAllSealCode = ""

        strAllContainerCode = ""

        strSeaConNote = ""

        ' 1900-01-01 is the empty value for both dates, and GetInsertSQL and GetUpdateSQL send it
        ' as it is.
        dtArgFromDate = CDate("1900-01-01")

        dtArgToDate = CDate("1900-01-01")

        lStatusContainerType = Nothing

        strArgLocation = ""

        strArgNote = ""

    End Sub

    '*********************************************************************
    '功    能:将对象设置成缺省新增状态
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Private Sub SetDefaultNew()

        ' The constructor's start state is exactly ClearData's reset.
        ClearData()

    End Sub

    '*********************************************************************
    '功    能:如果当前是修改状态则变成缺省新增状态
    '编写日期:2006-12-12 17:23:35
    '*********************************************************************
    Private Sub ChangeObjStatus()

        ' Only SOS_Normal moves to SOS_Modify. New, copied, modified and to-be-deleted objects
        ' keep their status, so edits before the first save do not cause an update.
        Select Case lObjStatus
            Case SysObjStatusConstants.SOS_ToBeNew, SysObjStatusConstants.SOS_ToBeCopy
            Case SysObjStatusConstants.SOS_Modify
            Case SysObjStatusConstants.SOS_Normal

                lObjStatus = SysObjStatusConstants.SOS_Modify

            Case SysObjStatusConstants.SOS_ToBeDelete
        End Select

    End Sub

    Private Sub CheckData()

    End Sub

End Class
