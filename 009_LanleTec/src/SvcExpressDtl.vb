''' <summary>
''' Keeps one row of the SvcExpressDtl table in memory and moves it to and from the database through
''' the service held in G_objService, which SetService sets. When a business property setter
''' receives a different value it calls ChangeObjStatus, which turns a record read by LoadFromDB
''' from Original into Edit, so SaveToDB then issues an UPDATE. A New record is inserted instead and
''' takes the key the database returns. CopyFromDB and Delete reuse the same private loader, and
''' ClearData resets the fields, the key and the status to the New defaults.
''' </summary>
Public Class SvcExpressDtl
    Inherits CalvoBex.SysBaseCargo


    Public Sub New()
        ' A fresh object starts in the New state with key -1, so SaveToDB on it inserts rather
        ' than updates.
        Call SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a connection; otherwise G_objService
    ''' keeps whatever it held before and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


#Region "基本数据定义..."

    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    '''  数据状态
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status directly without going through ChangeObjStatus, so a caller can
            ' force any state, for example Edit to make SaveToDB run an UPDATE.
            If Not lObjStatus = value Then lObjStatus = value
        End Set
        Get
            Return lObjStatus
        End Get
    End Property

    ''' <summary>
    ''' Holds the message of the last failed SaveToDB or Delete; nothing shown resets it, so a later
    ''' success leaves the old text in place.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    '''  错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Dim lExpressDtlID As Integer
    ''' <summary>
    '''  主键
    ''' </summary>
    Public Property ExpressDtlID() As Integer
        Set(ByVal value As Integer)
            ' Changing the key does not touch the status, yet the key chooses the row that
            ' argument-less LoadFromDB and Delete act on and that an Edit-state SaveToDB updates.
            lExpressDtlID = value
        End Set
        Get
            Return lExpressDtlID
        End Get
    End Property



#End Region

#Region "业务数据..."

    Dim strCustomDocNo As String
    ''' <summary>
    '''  客户单据号
    ''' </summary>
    Public Property CustomDocNo() As String
        Set(ByVal value As String)
            ' The comparison keeps an unchanged assignment from marking the record edited, so a
            ' loaded record stays Original and SaveToDB does nothing. The other business setters
            ' below follow the same pattern.
            If Not strCustomDocNo = value Then
                strCustomDocNo = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return strCustomDocNo
        End Get
    End Property

    Dim strCustomDocCode As String
    ''' <summary>
    '''  客户单据条码
    ''' </summary>
    Public Property CustomDocCode() As String
        Set(ByVal value As String)
            If Not strCustomDocCode = value Then
                strCustomDocCode = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return strCustomDocCode
        End Get
    End Property

    Dim strDocName As String
    ''' <summary>
    '''  单据件数
    ''' </summary>
    Public Property DocName() As String
        Set(ByVal value As String)
            If Not strDocName = value Then
                strDocName = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return strDocName
        End Get
    End Property

    Dim lDocType As Integer
    ''' <summary>
    '''  单据类型
    ''' </summary>
    Public Property DocType() As Integer
        Set(ByVal value As Integer)
            If Not lDocType = value Then
                lDocType = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return lDocType
        End Get
    End Property

    Dim strDocNote As String
    ''' <summary>
    '''  单据类型输入
    ''' </summary>
    Public Property DocNote() As String
        Set(ByVal value As String)
            If Not strDocNote = value Then
                strDocNote = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return strDocNote
        End Get
    End Property

    Dim strMakingPersonNo As String
    ''' <summary>
    '''  制单人
    ''' </summary>
    Public Property MakingPersonNo() As String
        Set(ByVal value As String)
            If Not strMakingPersonNo = value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return strMakingPersonNo
        End Get
    End Property

    Dim dtMakingDate As Date
    ''' <summary>
    '''  制单日期
    ''' </summary>
    Public Property MakingDate() As Date
        Set(ByVal value As Date)
            If Not dtMakingDate = value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return dtMakingDate
        End Get
    End Property

    Dim lExpressID As Integer
    ''' <summary>
    '''  快递单号
    ''' </summary>
    Public Property ExpressID() As Integer
        Set(ByVal value As Integer)
            If Not lExpressID = value Then
                lExpressID = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return lExpressID
        End Get
    End Property

    Dim lOrderCustomDocID As Integer
    ''' <summary>
    '''  业务客户单据ID
    ''' </summary>
    Public Property OrderCustomDocID() As Integer
        Set(ByVal value As Integer)
            If Not lOrderCustomDocID = value Then
                lOrderCustomDocID = value
                ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderCustomDocID
        End Get
    End Property

#End Region

#Region "DB操作..."

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With no argument the current key is used; on a fresh object both are -1, so the call
        ' returns False without touching any field.
        If lKey < 0 Then lKey = lExpressDtlID
        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) Then
            lExpressDtlID = lKey
            ' The row loads as Status_Original, so SaveToDB after a load only runs an UPDATE
            ' once a property has been changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Original
            Return True
        Else
            ' A failed load wipes the fields and leaves the object New with key -1 rather than
            ' half-filled.
            Call ClearData()
            Return False
        End If
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lExpressDtlID
        If lKey < 0 Then Return False

        ' Same key already loaded or saved and unchanged: the fields in memory match the row, so
        ' dropping the key and marking the record New is enough. SaveToDB then inserts a
        ' duplicate row without re-reading it.
        If lKey = lExpressDtlID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Original Then
            lExpressDtlID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
            Return True
        End If

        ' Reached when the key differs or the record is New or Edit; for example, key 7 in Edit
        ' re-reads row 7 and discards the unsaved changes before the copy is marked New.
        If LoadFromDB(lKey) Then
            lExpressDtlID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
            Return True
        Else
            ' LoadFromDB has already cleared the fields on failure.
            Return False
        End If
    End Function


    Public Function SaveToDB() As Boolean
        Dim strInsert As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
                    strInsert = GetInsertSQL()
                    ' The insert leaves out ExpressDtlID, so the database assigns it. The returned
                    ' value becomes the key even when it is 0 or negative, and the status then
                    ' stays New, so calling again repeats the insert.
                    lExpressDtlID = G_objService.DB_GetInsertID(strInsert, False)

                    If lExpressDtlID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Original
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If


                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Edit
                    ' The UPDATE writes all nine business columns whichever ones changed, and
                    ' targets the row given by the current lExpressDtlID.
                    strInsert = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strInsert, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Original
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Original
                    ' Nothing has changed since the last load or save, so no SQL is sent.
                    Return True

                Case Else
                    ' Any other state, such as Status_Deleted, is refused here.
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select

        Catch ex As Exception
            ' Database exceptions are returned as False with the message saved, not rethrown.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function


    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strDel As String = String.Empty

        If lKey < 0 Then lKey = lExpressDtlID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read before deleting, so a key with no row fails here. The read also
        ' overwrites this object's fields with that row, even when lKey differs from the
        ' current ExpressDtlID, so the key follows them.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        lExpressDtlID = lKey

        strDel = "Delete From SvcExpressDtl Where ExpressDtlID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strDel, False) Then
                ' After a successful delete the object is reset to an empty New record, so a later
                ' SaveToDB inserts rather than updating the removed row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                Call ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function


    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim dt As DataTable
        ' The key is numeric and is concatenated straight into the query.
        Dim strSQL As String = "Select * From SvcExpressDtl Where ExpressDtlID= " & lKey

        Try
            ' Only the first returned row is read. It does not set the key or the status;
            ' LoadFromDB and Delete set the key afterwards.
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt Is Nothing Then Return False
            If dt.Rows.Count = 0 Then Return False

            ' Each column passes through the service helpers, and the numeric ones are then
            ' converted with CInt. If a conversion throws partway through, the fields already
            ' assigned keep the new values.
            strCustomDocNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomDocNo"))
            strCustomDocCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomDocCode"))
            strDocName = G_objService.SB_MyTrim(dt.Rows(0).Item("DocName"))
            lDocType = CInt(G_objService.SB_MyVal(dt.Rows(0).Item("DocType")))
            strDocNote = G_objService.SB_MyTrim(dt.Rows(0).Item("DocNote"))
            strMakingPersonNo = G_objService.SB_MyTrim(dt.Rows(0).Item("MakingPersonNo"))
            dtMakingDate = G_objService.DB_MyDate(dt.Rows(0).Item("MakingDate"))
            lExpressID = CInt(G_objService.SB_MyVal(dt.Rows(0).Item("ExpressID")))
            lOrderCustomDocID = CInt(G_objService.SB_MyVal(dt.Rows(0).Item("OrderCustomDocID")))
            Return True
        Catch ex As Exception
            ' Errors are logged through Sys_WriteDebug and reported only as False; strErrorMsg is
            ' not set here.
            G_objService.Sys_WriteDebug("SvcExpressDtl.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function


    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcExpressDtl Set "

        ' Text columns are passed through SB_FormatSQLString and wrapped in single quotes. Integer
        ' columns go in bare, so with DocType 2 and key 7 the text contains "DocType =2," and ends
        ' with " Where ExpressDtlID =7".
        strSQL &= "CustomDocNo ='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL &= "CustomDocCode ='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strSQL &= "DocName ='" & G_objService.SB_FormatSQLString(strDocName) & "',"
        strSQL &= "DocType =" & lDocType & ","
        strSQL &= "DocNote ='" & G_objService.SB_FormatSQLString(strDocNote) & "',"
        strSQL &= "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as text in yyyy-MM-dd HH:mm:ss form, matching the form used in
        ' GetInsertSQL.
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ExpressID =" & lExpressID & ","
        strSQL &= "OrderCustomDocID =" & lOrderCustomDocID & ""

        strSQL &= " Where ExpressDtlID =" & lExpressDtlID
        Return strSQL
    End Function

    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcExpressDtl ("

        ' The column list and the values list must stay in the same order. A new column also needs
        ' matching lines in GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL &= "CustomDocNo,"
        strSQL &= "CustomDocCode,"
        strSQL &= "DocName,"
        strSQL &= "DocType,"
        strSQL &= "DocNote,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "ExpressID,"
        strSQL &= "OrderCustomDocID"

        strSQL &= ") Values("

        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDocName) & "',"
        strSQL &= lDocType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDocNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' On an unchanged cleared record, ExpressID and OrderCustomDocID are written as -1 and
        ' MakingDate as 1900-01-01 00:00:00.
        strSQL &= lExpressID & ","
        strSQL &= lOrderCustomDocID & ""

        strSQL = strSQL & ")"
        Return strSQL
    End Function


    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
        ' Key -1 marks that no row is bound: LoadFromDB and Delete called without an argument
        ' return False on it.
        lExpressDtlID = -1
        strCustomDocNo = ""
        strCustomDocCode = ""
        strDocName = ""
        lDocType = 0
        strDocNote = ""
        strMakingPersonNo = ""
        ' The string is converted implicitly to Date and serves as the empty date.
        dtMakingDate = "1900-01-01"
        lExpressID = -1
        lOrderCustomDocID = -1

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
                '新建
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Edit
                '编辑
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Original
                ' Only Original moves to Edit. New stays New, so its changes go out with the
                ' insert, and Edit and Deleted are left as they are.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Edit
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Deleted
        End Select
    End Sub

#End Region
End Class
