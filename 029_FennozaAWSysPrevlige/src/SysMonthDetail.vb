' Holds one SysMonthDetail row in memory and moves it to and from the database through a service
' object that must be attached with SetService before any database method runs. Property setters
' mark a loaded object as changed, and SaveToDB reads that status to choose between INSERT, UPDATE
' or no write at all. LoadFromDB and CopyFromDB fill the fields from a row, Delete removes a row
' and resets the object, and ClearData returns everything to an unsaved blank state. Failures
' return False and append text to ErrorMessage instead of raising.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst.SysObjStatusConstants

Public Class SysMonthDetail
    Inherits CalvoBex.SysBaseCargo

    '对象Status状态
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    '错误信息...
    Private strErrorMsg As String

    '数据实体...
    Private lMonthDetailID As Integer
    Private lMonthGrpIdx As Integer
    Private strFieldName As String
    Private strFieldExpression As String
    Private lFieldType As Integer
    Private lOrderIndex As Integer
    Private lPointType As Integer
    Private strCaption As String
    Private lCaptionIdx As Integer
    Private lWidth As Integer
    Private lTotalFlag As Integer
    Private lConstType As Integer

    Public Sub New()
        '设置为缺省的新状态...
        SetDefaultNew()
    End Sub

    '设置E_Service对象...
    Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a live connection, so a disconnected service
        ' leaves the previous one in place and the call returns False.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态号...
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning directly skips ChangeObjStatus, so callers can force any status, including
            ' one SaveToDB will refuse.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '错误信息...
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '主键 - MonthDetailID
    Public Property MonthDetailID() As Integer
        Get
            MonthDetailID = lMonthDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, changing the key does not mark the object as updated, so a
            ' later SaveToDB on a loaded object writes nothing.
            lMonthDetailID = Value
        End Set
    End Property


    '月报数据汇源组 - MonthGrpIdx
    Public Property MonthGrpIdx() As Integer
        Get
            MonthGrpIdx = lMonthGrpIdx
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter ignores an unchanged value, so reassigning the same data leaves a
            ' loaded object in Load status and SaveToDB skips the write.
            If lMonthGrpIdx = Value Then Exit Property
            lMonthGrpIdx = Value
            ChangeObjStatus()
        End Set
    End Property


    '字段名称 - FieldName
    Public Property FieldName() As String
        Get
            FieldName = strFieldName
        End Get
        Set(ByVal Value As String)
            If strFieldName = Value Then Exit Property
            strFieldName = Value
            ChangeObjStatus()
        End Set
    End Property


    '表达式 - FieldExpression
    Public Property FieldExpression() As String
        Get
            FieldExpression = strFieldExpression
        End Get
        Set(ByVal Value As String)
            If strFieldExpression = Value Then Exit Property
            strFieldExpression = Value
            ChangeObjStatus()
        End Set
    End Property


    '字段类型 - FieldType
    Public Property FieldType() As Integer
        Get
            FieldType = lFieldType
        End Get
        Set(ByVal Value As Integer)
            If lFieldType = Value Then Exit Property
            lFieldType = Value
            ChangeObjStatus()
        End Set
    End Property


    '顺序 - OrderIndex
    Public Property OrderIndex() As Integer
        Get
            OrderIndex = lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex = Value Then Exit Property
            lOrderIndex = Value
            ChangeObjStatus()
        End Set
    End Property


    '数据类型 - PointType
    Public Property PointType() As Integer
        Get
            PointType = lPointType
        End Get
        Set(ByVal Value As Integer)
            If lPointType = Value Then Exit Property
            lPointType = Value
            ChangeObjStatus()
        End Set
    End Property


    '说明 - Caption
    Public Property Caption() As String
        Get
            Caption = strCaption
        End Get
        Set(ByVal Value As String)
            If strCaption = Value Then Exit Property
            strCaption = Value
            ChangeObjStatus()
        End Set
    End Property


    '导出列索引 - CaptionIdx
    Public Property CaptionIdx() As Integer
        Get
            CaptionIdx = lCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lCaptionIdx = Value Then Exit Property
            lCaptionIdx = Value
            ChangeObjStatus()
        End Set
    End Property


    '列宽 - Width
    Public Property Width() As Integer
        Get
            Width = lWidth
        End Get
        Set(ByVal Value As Integer)
            If lWidth = Value Then Exit Property
            lWidth = Value
            ChangeObjStatus()
        End Set
    End Property


    '累加标志 - TotalFlag
    Public Property TotalFlag() As Integer
        Get
            TotalFlag = lTotalFlag
        End Get
        Set(ByVal Value As Integer)
            If lTotalFlag = Value Then Exit Property
            lTotalFlag = Value
            ChangeObjStatus()
        End Set
    End Property


    '固定行数据类别 - ConstType
    Public Property ConstType() As Integer
        Get
            ConstType = lConstType
        End Get
        Set(ByVal Value As Integer)
            If lConstType = Value Then Exit Property
            lConstType = Value
            ChangeObjStatus()
        End Set
    End Property


    '从数据库载入数据...
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ERR_Handle
        ' A negative or omitted key falls back to the object's own ID; if that is also -1 the
        ' function returns False without a message or any change to the object.
        If lKey < 0 Then
            lKey = lMonthDetailID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' A missing row or a read error jumps to the handler, which wipes all fields through
            ' ClearData, so a failed load never leaves half-filled data.
            If LoadDataFromDB(lKey) = False Then GoTo ERR_Handle
            lMonthDetailID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ERR_Handle
        End If
        ' Marking the object as loaded must come after the field reads, because those reads assign
        ' the private fields directly and would not change the status themselves.
        lObjStatus = sysStatusLoad
        Exit Function
ERR_Handle:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '从数据库载入数据...
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMonthDetailID
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMonthDetailID And lObjStatus = sysStatusLoad Then
            lMonthDetailID = -1
            lObjStatus = sysStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            lMonthDetailID = -1
            lObjStatus = sysStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '将数据保存到数据库...
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo ERR_Handle
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case sysStatusNew
                    strSQL = GetInsertSQL()
                    ' The database assigns the key; any result of zero or less is treated as a
                    ' failed insert and the object stays New.
                    lMonthDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMonthDetailID > 0 Then
                        ' After a successful insert the object counts as loaded, so editing a
                        ' property now leads to an UPDATE of the new row.
                        lObjStatus = sysStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ERR_Handle
                    End If
                Case sysStatusUpdate
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets lMonthDetailID, so the key must still match the row the
                    ' data came from.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = sysStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ERR_Handle
                    End If
                ' Nothing has changed since the last load or save, so success is reported without
                ' touching the database.
                Case sysStatusLoad
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ERR_Handle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ERR_Handle
        End If
        Exit Function
ERR_Handle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '从数据库删除数据...
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ERR_Handle

        ' As in LoadFromDB, an omitted key means this object's own row; with neither available the
        ' call fails with a message asking for an ID.
        If lKey < 0 Then
            lKey = lMonthDetailID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so it is concatenated straight into the statement without
            ' quoting.
            strSQL = "Delete From SysMonthDetail Where MonthDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = sysStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ERR_Handle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ERR_Handle
        End If

        ' Whatever key was deleted, this object is reset afterwards, clearing its ID to -1 and its
        ' status to New.
        ClearData()
        Exit Function

ERR_Handle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库载入数据...
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRec As Recordset
        On Error GoTo ERR_Handle
        Dim strSQL As String
        ' Selects every column, but only the ones named below are copied; the key itself is set by
        ' the caller after this returns True.
        strSQL = "Select * From SysMonthDetail Where MonthDetailID = " & lKey
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' An empty result is reported as False with no message of its own, and LoadFromDB then
        ' treats it as an error.
        If objRec.EOF Then
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim, so the stored
        ' values reach the fields in the form those service helpers return.
        lMonthGrpIdx = G_objService.SB_MyVal(objRec.Fields("MonthGrpIdx").Value)
        strFieldName = G_objService.SB_MyTrim(objRec.Fields("FieldName").Value)
        strFieldExpression = G_objService.SB_MyTrim(objRec.Fields("FieldExpression").Value)
        lFieldType = G_objService.SB_MyVal(objRec.Fields("FieldType").Value)
        lOrderIndex = G_objService.SB_MyVal(objRec.Fields("OrderIndex").Value)
        lPointType = G_objService.SB_MyVal(objRec.Fields("PointType").Value)
        strCaption = G_objService.SB_MyTrim(objRec.Fields("Caption").Value)
        lCaptionIdx = G_objService.SB_MyVal(objRec.Fields("CaptionIdx").Value)
        lWidth = G_objService.SB_MyVal(objRec.Fields("Width").Value)
        lTotalFlag = G_objService.SB_MyVal(objRec.Fields("TotalFlag").Value)
        lConstType = G_objService.SB_MyVal(objRec.Fields("ConstType").Value)

        Exit Function

ERR_Handle:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '取得Update的SQL语句...
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysMonthDetail Set "
        ' Integer fields are written unquoted while the three text fields are wrapped in single
        ' quotes after SB_FormatSQLString, and the columns follow the same order as GetInsertSQL.
        strSQL = strSQL & "MonthGrpIdx=" & lMonthGrpIdx & ","
        strSQL = strSQL & "FieldName='" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strSQL = strSQL & "FieldExpression='" & G_objService.SB_FormatSQLString(strFieldExpression) & "',"
        strSQL = strSQL & "FieldType=" & lFieldType & ","
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "PointType=" & lPointType & ","
        strSQL = strSQL & "Caption='" & G_objService.SB_FormatSQLString(strCaption) & "',"
        strSQL = strSQL & "CaptionIdx=" & lCaptionIdx & ","
        strSQL = strSQL & "Width=" & lWidth & ","
        strSQL = strSQL & "TotalFlag=" & lTotalFlag & ","
        strSQL = strSQL & "ConstType=" & lConstType & ""
        ' The WHERE uses the in-memory key, so an object whose ID is -1 would match no row.
        strSQL = strSQL & " Where MonthDetailID=" & lMonthDetailID

        GetUpdateSQL = strSQL
    End Function

    '取得Insert的SQL语句...
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' MonthDetailID is left out of the column list because the database generates it and
        ' SaveToDB reads it back through DB_GetInsertID.
        strSQL = "Insert Into SysMonthDetail ("
        strSQL = strSQL & "MonthGrpIdx,"
        strSQL = strSQL & "FieldName,"
        strSQL = strSQL & "FieldExpression,"
        strSQL = strSQL & "FieldType,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "PointType,"
        strSQL = strSQL & "Caption,"
        strSQL = strSQL & "CaptionIdx,"
        strSQL = strSQL & "Width,"
        strSQL = strSQL & "TotalFlag,"
        strSQL = strSQL & "ConstType"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lMonthGrpIdx & ","
        ' Text values are passed through SB_FormatSQLString before being placed between quotes;
        ' the numeric values are appended as they are.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFieldExpression) & "',"
        strSQL = strSQL & lFieldType & ","
        strSQL = strSQL & lOrderIndex & ","
        strSQL = strSQL & lPointType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCaption) & "',"
        strSQL = strSQL & lCaptionIdx & ","
        strSQL = strSQL & lWidth & ","
        strSQL = strSQL & lTotalFlag & ","
        strSQL = strSQL & lConstType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '清除对象的值...
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to New and ID -1 means a later SaveToDB inserts a fresh row rather than
        ' updating an old one.
        lObjStatus = sysStatusNew
        lMonthDetailID = -1
        lMonthGrpIdx = 0
        strFieldName = ""
        strFieldExpression = ""
        lFieldType = 0
        lOrderIndex = 0
        lPointType = 0
        strCaption = ""
        lCaptionIdx = 0
        lWidth = 0
        lTotalFlag = 0
        ' ConstType starts at -1 while the other numbers start at 0, so a cleared object does not
        ' carry a ConstType of 0.
        lConstType = -1
    End Sub

    '初始化类的一些...
    Private Sub SetDefaultNew()
        ' A new instance starts cleared: status New, ID -1, blank fields.
        ClearData()
    End Sub

    '改变对象的Status的状态...
    Private Sub ChangeObjStatus()
        ' Only Load changes, and it becomes Update. New stays New so an unsaved object still gets
        ' inserted, Update stays Update, and None stays None, which SaveToDB then rejects.
        If lObjStatus = sysStatusNone Then Exit Sub
        If lObjStatus = sysStatusUpdate Then Exit Sub
        If lObjStatus = sysStatusLoad Then lObjStatus = sysStatusUpdate
        If lObjStatus = sysStatusNew Then Exit Sub
    End Sub
End Class
