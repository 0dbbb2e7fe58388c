' Holds one SysFormTab row in memory and writes it back through the shared G_objService. The
' fields cover page and list position, type, caption, size, SQL text, URL and parameters, ordering
' and a flag. The record follows a state cycle held in lObjStatus: ClearData starts it as NEW, a
' successful LoadFromDB or SaveToDB marks it OK, and a data setter that changes a value turns OK
' into MOD. SaveToDB reads that state to pick the INSERT from GetInsertSQL or the UPDATE from
' GetUpdateSQL. Delete removes a row by key and clears the object, and failures return False.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex

Public Class SysFormTab
    Inherits SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: NEW inserts, MOD updates, OK writes nothing, and any other value
    ''' is rejected.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Read through ErrorMessage. Failure paths append to it and nothing in this class clears it,
    ''' so earlier messages stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Row key. ClearData and CopyFromDB set it to -1, and the methods read -1 as "no stored row".
    ''' </summary>
    Private lFormTabID As Integer       '对象标识
    Private lFormPageIndex As Integer   '处于哪个页面
    Private lFormListIndex As Integer   '处于列表的场合，所处列表号
    ''' <summary>
    ''' Stored exactly as given; the shown code does not check that the value is 0 or 1.
    ''' </summary>
    Private lTabType As Integer     '对象的类型(0.Form/1.列表)
    Private strTabCaption As String     '标题(序号/窗体名称)
    Private lTabCapIdx As Integer   '标题系列号
    Private strTabDesc As String    '描述
    Private lTabHeight As Integer   '高度
    Private lMatchIndex As Integer  '对应对象是否相同
    ''' <summary>
    ''' Held as plain text and written into the statement only as a quoted string value, after
    ''' SB_FormatSQLString.
    ''' </summary>
    Private strAttSQL As String     '属性SQL
    Private strTabURL As String     'URL
    Private strTabPara As String    'URL的参数
    Private lOrderIdx As Integer    '顺序
    ''' <summary>
    ''' ClearData resets this to 1, unlike the other numeric fields, which reset to 0.
    ''' </summary>
    Private lValidFlag As Integer   '处理结果代码

    ''' <summary>
    ''' The constructor goes through SetDefaultNew to ClearData, so a new instance is NEW with
    ''' FormTabID -1 and ValidFlag 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '设置缺省值
        Call SetDefaultNew()
    End Sub

    ' ***********************************************************************************************
    '     设置对象需要用到的OBJECT
    ' ***********************************************************************************************
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Keeps the service only while it reports a connection; a False result leaves the
        ' previously assigned G_objService in place.
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' ***********************************************************************************************
    '     存取数据对象状态
    ' ***********************************************************************************************
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lObjStatus_Renamed As SysConst.SysObjStatusConstants)
            ' Writes the state directly and skips ChangeObjStatus, so callers can mark the object
            ' OK, MOD or NEW by hand to steer SaveToDB.
            If lObjStatus <> lObjStatus_Renamed Then
                lObjStatus = lObjStatus_Renamed
            End If
        End Set
    End Property

#Region "属性"
    ' ***********************************************************************************************
    '     返回存放的最后一次的出错信息
    ' ***********************************************************************************************
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' ***********************************************************************************************
    '     存取对象标识
    ' ***********************************************************************************************
    Public Property FormTabID() As Integer
        Get
            FormTabID = lFormTabID
        End Get
        Set(ByVal lFormTabID_Renamed As Integer)
            ' The key setter does not call ChangeObjStatus. Changing FormTabID on an OK object
            ' therefore does not cause an UPDATE, while on a MOD object the next UPDATE is aimed
            ' at the new key.
            lFormTabID = lFormTabID_Renamed
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取处于哪个页面
    ' ***********************************************************************************************
    Public Property FormPageIndex() As Integer
        Get
            FormPageIndex = lFormPageIndex
        End Get
        Set(ByVal lFormPageIndex_Renamed As Integer)
            ' The data setters share this guard. For example, with a loaded OK row whose
            ' FormPageIndex is 2, setting 2 again changes nothing, while setting 3 stores it and
            ' moves the status to MOD.
            If lFormPageIndex <> lFormPageIndex_Renamed Then
                lFormPageIndex = lFormPageIndex_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取处于列表的场合，所处列表号
    ' ***********************************************************************************************
    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal lFormListIndex_Renamed As Integer)
            If lFormListIndex <> lFormListIndex_Renamed Then
                lFormListIndex = lFormListIndex_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取对象的类型(0.Form/1.列表)
    ' ***********************************************************************************************
    Public Property TabType() As Integer
        Get
            TabType = lTabType
        End Get
        Set(ByVal lTabType_Renamed As Integer)
            If lTabType <> lTabType_Renamed Then
                lTabType = lTabType_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取标题(序号/窗体名称)
    ' ***********************************************************************************************
    Public Property TabCaption() As String
        Get
            TabCaption = strTabCaption
        End Get
        Set(ByVal strTabCaption_Renamed As String)
            ' String inequality in VB treats Nothing like an empty string, so replacing "" with
            ' Nothing does not mark the object modified.
            If strTabCaption <> strTabCaption_Renamed Then
                strTabCaption = strTabCaption_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取标题系列号
    ' ***********************************************************************************************
    Public Property TabCapIdx() As Integer
        Get
            TabCapIdx = lTabCapIdx
        End Get
        Set(ByVal lTabCapIdx_Renamed As Integer)
            If lTabCapIdx <> lTabCapIdx_Renamed Then
                lTabCapIdx = lTabCapIdx_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取描述
    ' ***********************************************************************************************
    Public Property TabDesc() As String
        Get
            TabDesc = strTabDesc
        End Get
        Set(ByVal strTabDesc_Renamed As String)
            If strTabDesc <> strTabDesc_Renamed Then
                strTabDesc = strTabDesc_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取高度
    ' ***********************************************************************************************
    Public Property TabHeight() As Integer
        Get
            TabHeight = lTabHeight
        End Get
        Set(ByVal lTabHeight_Renamed As Integer)
            If lTabHeight <> lTabHeight_Renamed Then
                lTabHeight = lTabHeight_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取对应对象是否相同
    ' ***********************************************************************************************
    Public Property MatchIndex() As Integer
        Get
            MatchIndex = lMatchIndex
        End Get
        Set(ByVal lMatchIndex_Renamed As Integer)
            If lMatchIndex <> lMatchIndex_Renamed Then
                lMatchIndex = lMatchIndex_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取属性SQL
    ' ***********************************************************************************************
    Public Property AttSQL() As String
        Get
            AttSQL = strAttSQL
        End Get
        Set(ByVal strAttSQL_Renamed As String)
            ' Any change to this text marks the object modified, the same as the plain data
            ' fields.
            If strAttSQL <> strAttSQL_Renamed Then
                strAttSQL = strAttSQL_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取URL
    ' ***********************************************************************************************
    Public Property TabURL() As String
        Get
            TabURL = strTabURL
        End Get
        Set(ByVal strTabURL_Renamed As String)
            If strTabURL <> strTabURL_Renamed Then
                strTabURL = strTabURL_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取URL的参数
    ' ***********************************************************************************************
    Public Property TabPara() As String
        Get
            TabPara = strTabPara
        End Get
        Set(ByVal strTabPara_Renamed As String)
            If strTabPara <> strTabPara_Renamed Then
                strTabPara = strTabPara_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取顺序
    ' ***********************************************************************************************
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal lOrderIdx_Renamed As Integer)
            If lOrderIdx <> lOrderIdx_Renamed Then
                lOrderIdx = lOrderIdx_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ***********************************************************************************************
    '     存取处理结果代码
    ' ***********************************************************************************************
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal lValidFlag_Renamed As Integer)
            If lValidFlag <> lValidFlag_Renamed Then
                lValidFlag = lValidFlag_Renamed
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ' ***********************************************************************************************
    ' 函数:
    '     LoadFromDB
    ' 说明:
    '     从数据库取出指定过滤条件的对象
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来装载实际的数据内容。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandler

        ' Without an argument the current key is used; for example, FormTabID 40 with LoadFromDB()
        ' reads row 40.
        If lKey < 0 Then
            lKey = lFormTabID
        End If

        ' A cleared object has key -1, so it returns False here without an error message and
        ' without a database call.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        ' The connection is tested on each load, not only in SetService, so a dropped connection
        ' is reported as the no-connection message.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both for a missing row and for a read error; both cases
            ' end in ErrorHandler, which clears the object.
            If (Not LoadDataFromDB(lKey)) Then
                GoTo ErrorHandler
            End If

            lFormTabID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Only a complete load reaches here and marks the object OK, so it has nothing to save
        ' until a setter changes something.
        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
        Exit Function

ErrorHandler:
        ' ClearData resets the fields and the status but not strErrorMsg, so the message set
        ' before the jump is kept and ErrorToString() is appended after it.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     CopyFromDB
    ' 说明:
    '     从数据库取出指定过滤条件的对象，并且置为新增状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来装载实际的数据内容。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lFormTabID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lFormTabID And lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS Then
            lFormTabID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lFormTabID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     SaveToDB
    ' 说明:
    '     根据状态生成Insert或者Update语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    根据状态生成SQL，并存入数据库。
    ' ***********************************************************************************************
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect() Then

            ' DELETED and any unknown status reach Case Else and fail with the status message.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID executes the INSERT and returns the generated key, which is
                    ' stored straight into lFormTabID.
                    lFormTabID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Zero or a negative result counts as failure. The status then stays NEW, so
                    ' the next SaveToDB tries the insert again.
                    If (lFormTabID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS
                    strSQL = GetUpdateSQL()
                    ' GetUpdateSQL targets the row by lFormTabID, so the key must not have been
                    ' changed after loading.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                ' Saving an unchanged object succeeds at once, with no database work.
                Case SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                    SaveToDB = True
                    Exit Function

                ' A DELETED status is one of the values that reaches this failure branch.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        ' Common failure exit: the branch message comes first, then ErrorToString(), and
        ' lObjStatus keeps its value.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     Delete
    ' 说明:
    '     根据条件从数据库删除对象
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    按Key来删除数据。如不指定，则取当前的Key。
    ' ***********************************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        ' Same key fallback as in LoadFromDB. With no argument, a cleared object (key -1) gets the
        ' "enter a number" message.
        If lKey < 0 Then
            lKey = lFormTabID
        End If

        ' Returns before any database call, so the object's data is left untouched.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            ' The Integer key is concatenated as a number, and the statement removes only rows
            ' with that FormTabID.
            strSQL = "Delete From SysFormTab Where FormTabID= " & lKey & ""
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' This NEW status is overwritten by the ClearData call below, which sets NEW as
                ' well.
                lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS

                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Clears this object after any successful delete, whichever key was passed. For example,
        ' an object holding row 9 that calls Delete(4) removes row 4 and still resets itself to
        ' key -1.
        Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     LoadDataFromDB
    ' 说明:
    '     根据Key从数据库装载数据
    '    [输入]
    '    [输出]
    '    [返回]  True - 成功; False - 失败
    ' 描述:
    '    根据Key来装载实际的数据内容。
    ' ***********************************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As Recordset

        On Error GoTo ErrorHandler

        ' Reads all columns of the row for this key; the assignments below address each column by
        ' name.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysFormTab Where FormTabID = " & lKey, False)

        ' An empty result means no row has this key, and LoadFromDB turns that into a failed load.
        If rsData.EOF() Then
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numbers go through SB_MyVal and text through SB_MyTrim. Assigning the private fields
        ' directly avoids ChangeObjStatus, so loading never marks the object modified.
        lFormTabID = G_objService.SB_MyVal(rsData.Fields("FormTabID").Value)
        lFormPageIndex = G_objService.SB_MyVal(rsData.Fields("FormPageIndex").Value)
        lFormListIndex = G_objService.SB_MyVal(rsData.Fields("FormListIndex").Value)
        lTabType = G_objService.SB_MyVal(rsData.Fields("TabType").Value)
        strTabCaption = G_objService.SB_MyTrim(rsData.Fields("TabCaption").Value)
        lTabCapIdx = G_objService.SB_MyVal(rsData.Fields("TabCapIdx").Value)
        strTabDesc = G_objService.SB_MyTrim(rsData.Fields("TabDesc").Value)
        lTabHeight = G_objService.SB_MyVal(rsData.Fields("TabHeight").Value)
        lMatchIndex = G_objService.SB_MyVal(rsData.Fields("MatchIndex").Value)
        strAttSQL = G_objService.SB_MyTrim(rsData.Fields("AttSQL").Value)
        strTabURL = G_objService.SB_MyTrim(rsData.Fields("TabURL").Value)
        strTabPara = G_objService.SB_MyTrim(rsData.Fields("TabPara").Value)
        lOrderIdx = G_objService.SB_MyVal(rsData.Fields("OrderIdx").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        Exit Function

ErrorHandler:
        ' A failure while reading columns lands here. The partly filled fields are cleared
        ' afterwards by LoadFromDB's own ErrorHandler.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     GetUpdateSQL
    ' 说明:
    '     生成用于更新对象的SQL语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  SQL语句
    ' 描述:
    ' ***********************************************************************************************
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' FormTabID is not in the SET list; it appears only in the WHERE clause, so the key of a
        ' stored row never changes through an update.
        strSQL = "Update SysFormTab Set "
        strSQL = strSQL & "FormPageIndex=" & lFormPageIndex & ","
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ","
        strSQL = strSQL & "TabType=" & lTabType & ","
        ' Text columns are escaped with SB_FormatSQLString and wrapped in single quotes; Integer
        ' columns are written unquoted.
        strSQL = strSQL & "TabCaption='" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & "TabCapIdx=" & lTabCapIdx & ","
        strSQL = strSQL & "TabDesc='" & G_objService.SB_FormatSQLString(strTabDesc) & "',"
        strSQL = strSQL & "TabHeight=" & lTabHeight & ","
        strSQL = strSQL & "MatchIndex=" & lMatchIndex & ","
        ' The stored SQL text is written like any other string value and is not executed here.
        strSQL = strSQL & "AttSQL='" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & "TabURL='" & G_objService.SB_FormatSQLString(strTabURL) & "',"
        strSQL = strSQL & "TabPara='" & G_objService.SB_FormatSQLString(strTabPara) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ""
        ' With FormTabID -1 this WHERE clause matches no row; SaveToDB reaches this path only in
        ' MOD status.
        strSQL = strSQL & " Where FormTabID=" & lFormTabID

        GetUpdateSQL = strSQL

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     GetInsertSQL
    ' 说明:
    '     生成用于新增对象的SQL语句
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]  SQL语句
    ' 描述:
    ' ***********************************************************************************************
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is omitted, and SaveToDB reads the new key back through DB_GetInsertID.
        strSQL = "Insert Into SysFormTab ("
        strSQL = strSQL & "FormPageIndex,"
        strSQL = strSQL & "FormListIndex,"
        strSQL = strSQL & "TabType,"
        strSQL = strSQL & "TabCaption,"
        strSQL = strSQL & "TabCapIdx,"
        strSQL = strSQL & "TabDesc,"
        strSQL = strSQL & "TabHeight,"
        strSQL = strSQL & "MatchIndex,"
        strSQL = strSQL & "AttSQL,"
        strSQL = strSQL & "TabURL,"
        strSQL = strSQL & "TabPara,"
        strSQL = strSQL & "OrderIdx,"
        strSQL = strSQL & "ValidFlag"
        ' The thirteen values below must follow the same order as the thirteen columns above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lFormPageIndex & ","
        strSQL = strSQL & lFormListIndex & ","
        strSQL = strSQL & lTabType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabCaption) & "',"
        strSQL = strSQL & lTabCapIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabDesc) & "',"
        strSQL = strSQL & lTabHeight & ","
        strSQL = strSQL & lMatchIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttSQL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabURL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTabPara) & "',"
        strSQL = strSQL & lOrderIdx & ","
        strSQL = strSQL & lValidFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ' ***********************************************************************************************
    ' 函数:
    '     ClearData
    ' 说明:
    '     清除数据，并置为新增状态
    ' 参数:
    '    [输入]  bCopy - 是否是复制状态，空串相当于False。
    '    [输出]
    '    [返回]
    ' 描述:
    ' ***********************************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets all fields to defaults and the status to NEW. Failed loads, successful deletes
        ' and the constructor all rely on this.
        lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS

        lFormTabID = -1
        lFormPageIndex = 0
        lFormListIndex = 0
        lTabType = 0
        strTabCaption = ""
        lTabCapIdx = 0
        strTabDesc = ""
        lTabHeight = 0
        lMatchIndex = 0
        strAttSQL = ""
        strTabURL = ""
        strTabPara = ""
        lOrderIdx = 0
        ' The default flag is 1 here, so a new record is inserted with ValidFlag 1 unless a caller
        ' changes it.
        lValidFlag = 1

    End Sub

    ' ***********************************************************************************************
    ' 函数:
    '     SetDefaultNew
    ' 说明:
    '     初始化为新增状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]
    ' 描述:
    ' ***********************************************************************************************
    Private Sub SetDefaultNew()

        ' 置为新增状态
        Call ClearData()

    End Sub

    ' ***********************************************************************************************
    ' 函数:
    '     ChangeObjStatus
    ' 说明:
    '     调整对象状态
    ' 参数:
    '    [输入]
    '    [输出]
    '    [返回]
    ' 描述:
    '    当数据改变后，相应的调整状态到修改状态。
    ' ***********************************************************************************************
    Private Sub ChangeObjStatus()

        ' Only an OK object becomes MOD. A NEW object stays NEW so SaveToDB still inserts it, and
        ' MOD or DELETED stay as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SYSDATA_NEW_STATUS
            Case SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS
            Case SysConst.SysObjStatusConstants.SYSDATA_OK_STATUS
                lObjStatus = SysConst.SysObjStatusConstants.SYSDATA_MOD_STATUS  ' 修改状态
            Case SysConst.SysObjStatusConstants.SYSDATA_DELETED_STATUS
        End Select

    End Sub

End Class
