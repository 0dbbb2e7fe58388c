' Holds one row of the B2CEDIObject table (ObjectNo, RowStart, ExcleType) and saves, reloads or
' deletes it through the server kept in G_objService by SetService. ObjStatus links the steps. A
' load or a successful save marks the object FromLoad, and a changed RowStart or ExcleType moves
' it to Modify. ClearData, Delete and CopyFromDB return it to New. SaveToDB inserts when New,
' updates when Modify and does nothing when FromLoad, so the status must reflect the object's
' history before saving. Failures return False, and the database paths append a reason to
' ErrorMessage.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Namespace SvcB2C
''' <summary>
''' B2C对照物件
''' </summary>
Public Class B2CEDIObject
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB branches on this value, and only ChangeObjStatus, the load, save, delete and clear
    ''' paths, and the ObjStatus setter write it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '物件状态
    ''' <summary>
    ''' Each known failure overwrites this with its own reason before VB.ErrorToString is appended.
    ''' A missing row appends only, after any older text.
    ''' </summary>
    Private strErrorMsg As String '执行错误时此属性返回说明

    ''' <summary>
    ''' Text key; Delete, CopyFromDB and LoadDataFromDB need it convertible to Integer, and updates
    ''' use Val of it.
    ''' </summary>
    Private strObjectNo As String '【自动调入】
    Private lRowStart As Integer '开始行号
    ''' <summary>
    ''' Loaded and saved as a plain number; the code here does not check that it is 1 or 2.
    ''' </summary>
    Private lExcleType As Integer '源码类型，1-excel(xls)；2-excel(xlsx)；

    Public Sub New()
        ' Leaves the object empty and New, so without a load the first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' 设置物件的数据库服务器
    ''' </summary>
    ''' <param name="objSvc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' A disconnected server is refused and the old G_objService is kept.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 物件状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>物件初始时为 0，从数据库调入物件数据后为 1，任意一个物件内容改变即变为 2，从其它状态改变为 3(暂不使用)</remarks>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 【只读】执行错误时此属性返回说明
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 【新建、调入均可改属性】B2C对照物件编号 【ObjectNo】
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>新建时必须手动输入(比如用GetObjectNewNo取得)，从数据库调入物件数据时自动读入</remarks>
    Public Property ObjectNo() As String
        Get
            Return strObjectNo
        End Get
        Set(ByVal Value As String)
            ' Setting the key does not mark the object modified; only RowStart and ExcleType do.
            strObjectNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 开始行号 【RowStart】
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>新建时默认为 0，从数据库调入物件数据时自动读入，调入后一经修改物件状态立即变为 2</remarks>
    Public Property RowStart() As Integer
        Get
            Return lRowStart
        End Get
        Set(ByVal Value As Integer)
            ' Writing an unchanged value does not call ChangeObjStatus, so the object is not
            ' flagged for an update.
            If lRowStart <> Value Then
                lRowStart = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 源码类型，1-excel(xls)；2-excel(xlsx)； 【ExcleType】
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ExcleType() As Integer
        Get
            Return lExcleType
        End Get
        Set(ByVal Value As Integer)
            If lExcleType <> Value Then
                lExcleType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 按【B2C对照物件编号】从数据库中装载物件 
    ''' (装载后物件状态 = 1)
    ''' </summary>
    ''' <param name="strKey">B2C对照物件编号，为零长度时使用物件内部的编号</param>
    ''' <returns>传入的 strKey 为零长度返回 0(False)，传入的 strKey 无效返回 0(False)，读取数据内部错误返回 0(False)</returns>
    ''' <remarks>strKey为零长度时载入物件内部编号的数据; strkey指定时如果物件内部已经有数据，则总是刷新</remarks>
    Public Function LoadFromDB(ByVal strKey As String) As Boolean
        Dim bolRet As Boolean

        On Error GoTo ErrorHand

        ' An empty key falls back to the current ObjectNo; both empty returns False without a
        ' message.
        If strKey.Length = 0 Then strKey = strObjectNo
        If strKey.Length = 0 Then Return False

        bolRet = False
        If G_objService.DB_IsConnect Then
            ' The text key is converted to Integer for LoadDataFromDB; a conversion error or an
            ' absent row jumps to ErrorHand.
            If LoadDataFromDB(strKey) = False Then GoTo ErrorHand
            strObjectNo = strKey
            bolRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' Set only when a row was actually read.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad

        Return bolRet

ErrorHand:
        ' On failure the object is reset to New and empty, discarding any data it held before.
        ClearData(False)
        strErrorMsg = strErrorMsg & VB.ErrorToString
        Return False
    End Function

    ''' <summary>
    ''' 按【B2C对照物件编号】从数据库中装载物件
    ''' (装载后物件状态 = 0)
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    ''' <remarks>只复制数据到另一个物件中，仅用于装载的数据与物件类型相同且又想使用所装载数据的情况</remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Without an explicit key, a stored ObjectNo is required; otherwise False is returned with
        ' no message.
        If lKey < 0 And strObjectNo.Length = 0 Then Return False
        If lKey < 0 Then lKey = strObjectNo
        If lKey < 0 Then Return False

        ' The wanted row is already loaded, so the read is skipped. The object keeps its values,
        ' takes -1 as its key and becomes New, so saving creates a copy.
        If lKey = strObjectNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad Then
            strObjectNo = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

            Return True
        End If

        ' A different or unloaded key is read first, then detached the same way.
        If LoadFromDB(lKey) Then
            strObjectNo = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' 保存物件的数据到数据库
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHand

        If G_objService.DB_IsConnect Then
            ' Example: a loaded object whose RowStart goes from 1 to 3 is Modify, so this runs
            ' GetUpdateSQL and returns to FromLoad on success.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    'add new row
                    strSQL = GetInsertSQL()
                    ' The returned ID replaces the key. An empty ID is treated as a failed insert
                    ' and leaves the status New.
                    strObjectNo = G_objService.DB_GetInsertID(strSQL, False)
                    If strObjectNo.Length > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad

                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHand
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
                    strSQL = GetUpdateSQL()
                    ' A False from DB_ExecUpdateSQL keeps the status at Modify, so a later save
                    ' retries the update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad

                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHand
                    End If

                ' An unchanged loaded object needs no write, and the call counts as a success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
                    Return True

                ' OldChanged, or any status forced through ObjStatus, is rejected.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHand

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

ErrorHand:
        strErrorMsg = strErrorMsg & VB.ErrorToString
        Return False
    End Function

    ''' <summary>
    ''' 按【B2C对照物件编号】从数据库中删除物件的数据
    ''' </summary>
    ''' <param name="lKey">B2C对照物件编号，缺省为使用物件内部的编号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHand

        ' The default -1 takes the stored key; a non-numeric stored key fails conversion and ends
        ' in ErrorHand.
        If lKey < 0 Then lKey = strObjectNo
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' Every row with this ObjectNo is removed.
            strSQL = "Delete From B2CEDIObject Where ObjectNo= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHand
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' Runs only when the delete succeeded; the fields are cleared but the True result is kept.
        ClearData(False)
        Exit Function

ErrorHand:
        strErrorMsg = strErrorMsg & VB.ErrorToString
        Return False
    End Function

    ''' <summary>
    ''' 按B2C对照物件编号从数据库中装载物件的数据 - 内部使用
    ''' </summary>
    ''' <param name="lKey">B2C对照物件编号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim data As ADODB.Recordset

        On Error GoTo ErrorHand

        ' Only the first row is used; an empty recordset returns False without an error message.
        data = G_objService.DB_ExecSelectSQL("Select * From B2CEDIObject Where ObjectNo = " & lKey, False)
        If data.EOF Then
            LoadDataFromDB = False

            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '【自动调入】
        strObjectNo = G_objService.SB_MyTrim(data.Fields("ObjectNo").Value)
        lRowStart = G_objService.SB_MyVal(data.Fields("RowStart").Value)
        lExcleType = G_objService.SB_MyVal(data.Fields("ExcleType").Value)

        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & VB.ErrorToString
        Return False
    End Function

    ''' <summary>
    ''' 返回物件当前值所对应的 SQL Update 字符串 - 内部使用
    ''' </summary>
    ''' <returns>B2C对照物件 SQL Update 字符串</returns>
    ''' <remarks></remarks>
    Private Function GetUpdateSQL() As String
        Dim strRet As String

        strRet = "Update B2CEDIObject Set "

        ' Example: RowStart 2, ExcleType 1 and key "8" give Update B2CEDIObject Set
        ' RowStart=2,ExcleType=1 Where ObjectNo=8; the key column is not rewritten.
        strRet = strRet & "RowStart=" & lRowStart & ","

        strRet = strRet & "ExcleType=" & lExcleType & ""

        strRet = strRet & " Where ObjectNo=" & Val(strObjectNo)

        GetUpdateSQL = strRet
    End Function

    ''' <summary>
    ''' 返回物件当前值所对应的 SQL Insert 字符串 - 内部使用
    ''' </summary>
    ''' <returns>B2C对照物件 SQL Insert 字符串</returns>
    ''' <remarks></remarks>
    Private Function GetInsertSQL() As String
        Dim strRet As String

        strRet = "Insert Into B2CEDIObject ("
        strRet = strRet & "ObjectNo,"
        strRet = strRet & "RowStart,"
        strRet = strRet & "ExcleType"
        strRet = strRet & ") Values("

        ' The key goes in quoted after SB_FormatSQLString, while RowStart and ExcleType go in as
        ' bare numbers.
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(ObjectNo) & "',"

        strRet = strRet & lRowStart & ","

        strRet = strRet & lExcleType & ""

        strRet = strRet & ")"

        Return strRet
    End Function

    ''' <summary>
    ''' 清除数据
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The bCopy argument has no effect; status, key and both numbers are reset every time,
        ' while ErrorMessage is not.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

        strObjectNo = ""
        lRowStart = 0
        lExcleType = 0
    End Sub

    ''' <summary>
    ''' 将 B2C对照物件设成默认(没有数据并且物件类型是新建的)状态 - 内部使用
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' 改变物件状态 - 内部使用
    ''' </summary>
    ''' <remarks>当状态是 0、2或3 时状态不改变；当状态是 1 时状态改变为 2</remarks>
    Private Sub ChangeObjStatus()
        ' Just FromLoad becomes Modify. A New object stays New however often it is edited, so
        ' SaveToDB still inserts it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                '没有数据或创建时状态不改变
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
                '已经是编辑中状态
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusOldChanged
                '旧数据已经改过状态不改变
        End Select
    End Sub
End Class
End Namespace
