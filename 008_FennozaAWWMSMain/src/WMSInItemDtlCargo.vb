' Maps one row of the WMSInItemDtlCargo table to an object, with load, copy, save and delete done
' through the connected service held in G_objService. Each write goes through a private state
' field: Null means the object has no matching row and the next save inserts one, New means it
' matches its row, and Modified means a property changed after a load or save, so the next save
' runs an update. Property setters mark changes by calling ChangeObjStatus only when the value
' really differs. SetService must succeed before any database method is called, because each one
' reads G_objService.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports RenveTor
Imports AWSysPrevlige
Imports AWSvcMain
Imports SysPrtTemplet
Imports Fennoza.AWSysScript.AWSysScriptAPI

Public Class WMSInItemDtlCargo
    Inherits SysBaseCargo

    ''' <summary>
    ''' Starts as Null, so a freshly built object is inserted on its first SaveToDB; ClearData,
    ''' CopyFromDB and Delete also return it to Null.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants = SysObjStatusConstants.SysObjStatusNull
    Dim strErrorMsg As String = ""

    Dim lInItemDtlCargoID As Int32              '标识列
    Dim lInItemDtlID As Int32              '主表ID
    Dim lInItemID As Int32              '主表ID
    Dim lInPreMainID As Int32              '主表ID
    Dim lInMainID As Int32              '主表ID
    Dim lOutPreMainID As Int32              '主表ID
    Dim lOutMainID As Int32              '主表ID
    Dim strDtlCargoNo As String              '货号
    Dim cDtlCargoQty As Decimal              '数量
    Dim strDtlCargoBarCode As String              '货物条码
    Dim dtMakingDate As Date              '入库时间
    Dim strMakingPersonNo As String              '操作人

    Public Sub New()
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Accepts the service only while its database is connected; on False the previous G_objService
    ''' is kept.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Callers can force the state here, for example setting Modified so the next SaveToDB rewrites
    ''' the row; no check is made on the value.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If Not lObjStatus = Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Messages accumulate: failure paths append ErrorToString() to any text already set, and
    ''' nothing in this class resets the message between calls.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, assigning the key does not mark the object Modified, yet
    ''' GetUpdateSQL uses it in its Where clause.
    ''' </summary>
    Public Property InItemDtlCargoID() As Int32 '标识列
        Get
            Return lInItemDtlCargoID
        End Get
        Set(ByVal Value As Int32)
            lInItemDtlCargoID = Value
        End Set
    End Property

    Public Property InItemDtlID() As Int32 '主表ID
        Get
            Return lInItemDtlID
        End Get
        Set(ByVal Value As Int32)
            ' The equality test keeps a repeated assignment from marking the object changed: after
            ' loading InItemDtlID 7, setting 7 again leaves the state New.
            If Not lInItemDtlID = Value Then
                lInItemDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemID() As Int32 '主表ID
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Int32)
            If Not lInItemID = Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreMainID() As Int32 '主表ID
        Get
            Return lInPreMainID
        End Get
        Set(ByVal Value As Int32)
            If Not lInPreMainID = Value Then
                lInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainID() As Int32 '主表ID
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Int32)
            If Not lInMainID = Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainID() As Int32 '主表ID
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Int32)
            If Not lOutPreMainID = Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainID() As Int32 '主表ID
        Get
            Return lOutMainID
        End Get
        Set(ByVal Value As Int32)
            If Not lOutMainID = Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlCargoNo() As String '货号
        Get
            Return strDtlCargoNo
        End Get
        Set(ByVal Value As String)
            If Not strDtlCargoNo = Value Then
                strDtlCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlCargoQty() As Decimal '数量
        Get
            Return cDtlCargoQty
        End Get
        Set(ByVal Value As Decimal)
            If Not cDtlCargoQty = Value Then
                cDtlCargoQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlCargoBarCode() As String '货物条码
        Get
            Return strDtlCargoBarCode
        End Get
        Set(ByVal Value As String)
            If Not strDtlCargoBarCode = Value Then
                strDtlCargoBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date '入库时间
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Not dtMakingDate = Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String '操作人
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Not strMakingPersonNo = Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With no argument the current key is used; after ClearData that key is -1, so the call
    ''' returns False without querying.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lInItemDtlCargoID
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both for a missing row and for a read error, and both
            ' paths end in ClearData.
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            lInItemDtlCargoID = lKey
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success; marking the object New means an immediate SaveToDB does nothing
        ' until a property changes.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        Return bResult
' Any failure clears every field, so a failed load never leaves values from an earlier row behind.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a row: the key is set to -1 and the state to Null,
    ''' so the next SaveToDB inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lInItemDtlCargoID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lInItemDtlCargoID And lObjStatus = SysObjStatusConstants.SysObjStatusNew Then
            lInItemDtlCargoID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNull
            Return True
        ElseIf LoadFromDB(lKey) Then
            lInItemDtlCargoID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNull
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim bResult As Boolean
        On Error GoTo L2
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNull
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the identity value the database
                    ' assigned; anything not above 0 is treated as a failed insert.
                    lInItemDtlCargoID = G_objService.DB_GetInsertID(strSQL, False)

                    If lInItemDtlCargoID > 0 Then
                        ' Once inserted, the object matches its row, so later property changes
                        ' move it to Modified and the next save updates rather than inserts again.
                        lObjStatus = SysObjStatusConstants.SysObjStatusNew
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                ' Example: after loading row 15 and changing DtlCargoQty from 3 to 5 the state is
                ' Modified, so this runs an Update with Where InItemDtlCargoID=15 and sets the
                ' state back to New.
                Case SysObjStatusConstants.SysObjStatusModified
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusNew
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing has changed since the last load or save, so success is reported without
                ' touching the database.
                Case SysObjStatusConstants.SysObjStatusNew
                    bResult = True

                ' Any other state, such as Deleted, is refused with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Return bResult
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Deletes by the given key, or by the current key when none is given; a key below 0 is
    ''' rejected before connecting.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lInItemDtlCargoID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Dim strSQL As String
        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From WMSInItemDtlCargo Where InItemDtlCargoID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete the object is set to Null and cleared, so saving it
                ' again would insert a fresh row with default values.
                lObjStatus = SysObjStatusConstants.SysObjStatusNull
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim bResult As Boolean
        ' Selects by the identity key, so at most the one matching row is read.
        Dim rsResult As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From WMSInItemDtlCargo Where InItemDtlCargoID = " & lKey, False)

        ' An empty result means no row has this key; leaving through Exit Function returns False,
        ' and the caller then clears the object.
        If rsResult.EOF = True Then
            bResult = False
            rsResult.Close()
            Exit Function
        End If
        bResult = True
        ' Each column goes through SB_MyVal, SB_MyTrim or DB_MyDate on G_objService before it is
        ' stored in its field.
        lInItemDtlCargoID = G_objService.SB_MyVal(rsResult.Fields("InItemDtlCargoID").Value)
        lInItemDtlID = G_objService.SB_MyVal(rsResult.Fields("InItemDtlID").Value)
        lInItemID = G_objService.SB_MyVal(rsResult.Fields("InItemID").Value)
        lInPreMainID = G_objService.SB_MyVal(rsResult.Fields("InPreMainID").Value)
        lInMainID = G_objService.SB_MyVal(rsResult.Fields("InMainID").Value)
        lOutPreMainID = G_objService.SB_MyVal(rsResult.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(rsResult.Fields("OutMainID").Value)
        strDtlCargoNo = G_objService.SB_MyTrim(rsResult.Fields("DtlCargoNo").Value)
        cDtlCargoQty = G_objService.SB_MyVal(rsResult.Fields("DtlCargoQty").Value)
        strDtlCargoBarCode = G_objService.SB_MyTrim(rsResult.Fields("DtlCargoBarCode").Value)
        ' Fields are assigned directly rather than through the properties, so loading does not
        ' trigger ChangeObjStatus.
        dtMakingDate = G_objService.DB_MyDate(rsResult.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsResult.Fields("MakingPersonNo").Value)
        rsResult.Close()
        Return bResult
L0:
        ' Closes the recordset only if it was opened before the error, so a failure in the query
        ' itself skips the close.
        If Not rsResult Is Nothing AndAlso rsResult.State = ADODB.ObjectStateEnum.adStateOpen Then rsResult.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function GetUpdateSQL() As String
        ' Every column except the key is rewritten, not only the ones that changed.
        Dim strUpdate As String = "Update WMSInItemDtlCargo Set "
        strUpdate = strUpdate & "InItemDtlID=" & lInItemDtlID & ","
        strUpdate = strUpdate & "InItemID=" & lInItemID & ","
        strUpdate = strUpdate & "InPreMainID=" & lInPreMainID & ","
        strUpdate = strUpdate & "InMainID=" & lInMainID & ","
        strUpdate = strUpdate & "OutPreMainID=" & lOutPreMainID & ","
        strUpdate = strUpdate & "OutMainID=" & lOutMainID & ","
        ' Text values pass through SB_FormatSQLString before being quoted, while numeric values
        ' are concatenated directly.
        strUpdate = strUpdate & "DtlCargoNo='" & G_objService.SB_FormatSQLString(strDtlCargoNo) & "',"
        strUpdate = strUpdate & "DtlCargoQty=" & cDtlCargoQty & ","
        strUpdate = strUpdate & "DtlCargoBarCode='" & G_objService.SB_FormatSQLString(strDtlCargoBarCode) & "',"
        ' The date is written as a quoted text literal in a fixed year-month-day 24-hour layout.
        strUpdate = strUpdate & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdate = strUpdate & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strUpdate = strUpdate & " Where InItemDtlCargoID=" & lInItemDtlCargoID

        Return strUpdate
    End Function

    Private Function GetInsertSQL() As String
        ' The identity column is left out so the database assigns it; the column list and the
        ' value list below must stay in the same order.
        Dim strInsert As String = "Insert Into WMSInItemDtlCargo ("
        strInsert = strInsert & "InItemDtlID,"
        strInsert = strInsert & "InItemID,"
        strInsert = strInsert & "InPreMainID,"
        strInsert = strInsert & "InMainID,"
        strInsert = strInsert & "OutPreMainID,"
        strInsert = strInsert & "OutMainID,"
        strInsert = strInsert & "DtlCargoNo,"
        strInsert = strInsert & "DtlCargoQty,"
        strInsert = strInsert & "DtlCargoBarCode,"
        strInsert = strInsert & "MakingDate,"
        strInsert = strInsert & "MakingPersonNo"
        strInsert = strInsert & ") Values("

        strInsert = strInsert & lInItemDtlID & ","
        strInsert = strInsert & lInItemID & ","
        strInsert = strInsert & lInPreMainID & ","
        strInsert = strInsert & lInMainID & ","
        strInsert = strInsert & lOutPreMainID & ","
        strInsert = strInsert & lOutMainID & ","
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strDtlCargoNo) & "',"
        strInsert = strInsert & cDtlCargoQty & ","
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strDtlCargoBarCode) & "',"
        strInsert = strInsert & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strInsert = strInsert & ")"

        Return strInsert
    End Function

    ''' <summary>
    ''' Resets the object to an unsaved, empty record; -1 marks every id as unset, and LoadFromDB
    ''' and Delete refuse a key below 0.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysObjStatusNull
        lInItemDtlCargoID = -1
        lInItemDtlID = -1
        lInItemID = -1
        lInPreMainID = -1
        lInMainID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        strDtlCargoNo = ""
        cDtlCargoQty = 0
        strDtlCargoBarCode = ""
        ' The string is converted to a date at run time, giving 1900-01-01 at midnight as the
        ' placeholder for no date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()

    End Sub

    ''' <summary>
    ''' Only New changes, to Modified: an unsaved Null object stays Null so it is still inserted,
    ''' and a Modified or Deleted object keeps its state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNull
            Case SysObjStatusConstants.SysObjStatusModified
            Case SysObjStatusConstants.SysObjStatusNew
                lObjStatus = SysObjStatusConstants.SysObjStatusModified
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
End Class
