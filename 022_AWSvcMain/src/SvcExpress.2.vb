' Keeps one SvcExpress table row in memory as a set of fields and moves it to and from the
' database through G_objService. Every property setter except ExpressID goes through
' ChangeObjStatus, which turns a SAVED object into UPDATED. SaveToDB reads that status to choose
' between an INSERT built by GetInsertSQL and an UPDATE built by GetUpdateSQL. LoadFromDB,
' CopyFromDB and Delete take an optional key that falls back to the current ExpressID, and they
' fill, re-mark or reset the fields through LoadDataFromDB and ClearData. Failures leave text in
' strErrorMsg, which ErrorMessage exposes.
Imports CalvoBex

''' <summary>
''' The constructor runs ClearData through SetDefaultNew, so a new object starts NEWED with
''' ExpressID -1, empty strings, zero numbers and 1900-01-01 dates.
''' </summary>
Public Class SvcExpress
    Inherits SysBaseCargo

    ''' <summary>
    ''' Goes NEWED to SAVED on a load or insert, SAVED to UPDATED on any real field change, and back
    ''' to NEWED on a clear, copy or delete. SaveToDB reads it to pick its path.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Set just before a jump to an error handler, which then appends ErrorToString() text to it.
    ''' Earlier text is not cleared by the database methods.
    ''' </summary>
    Dim strErrorMsg As String '错误信息记录

    ''' <summary>
    ''' Row key; -1 means the object holds no stored row. It is not part of the INSERT, is taken
    ''' from DB_GetInsertID after one, and is the WHERE key for UPDATE and the default key for load,
    ''' copy and delete.
    ''' </summary>
    Dim lExpressID As Integer
    Dim lExpressType As Integer
    Dim lStatusExpress As Integer
    ''' <summary>
    ''' If this is still empty when a NEWED object is saved, SetFlowNo fills it from a generated
    ''' flow number before the INSERT text is built.
    ''' </summary>
    Dim strExpressCode As String
    Dim strExpressCorpNo As String
    ''' <summary>
    ''' MakingDate and OverDate are 1900-01-01 after ClearData and are written to SQL as quoted text
    ''' in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim lPayType As Integer
    Dim cFeeAmount As Decimal
    Dim strCustomerNo As String
    Dim strCustomerName As String
    Dim strContactor As String
    Dim strTel As String
    Dim strFax As String
    Dim strAddress As String
    Dim strCity As String
    Dim strDescription As String
    Dim strExpressNote As String
    Dim lOverFlag As Integer
    Dim strOverPersonNo As String
    Dim dtOverDate As Date
    Dim strDepartmentNo As String
    Dim strSectionNo As String
    Dim strExpressNo As String

    Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the given service only if it reports a live connection. A disconnected one is refused
    ''' with False, and the service already held stays in place for the database methods.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly does not run ChangeObjStatus, so a caller can force
            ' the next SaveToDB path. For example, setting UPDATED on a loaded object makes
            ' SaveToDB rewrite its row.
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
    ''' Unlike the other setters, this one does not mark the object UPDATED. Changing only the key
    ''' leaves a SAVED object SAVED, so SaveToDB writes nothing.
    ''' </summary>
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal value As Integer)
            lExpressID = value
        End Set
    End Property


    Public Property ExpressType() As Integer
        Get
            Return lExpressType
        End Get
        Set(ByVal value As Integer)
            ' Each setter from here on compares first and calls ChangeObjStatus only on a real
            ' change. Assigning the same value again keeps a SAVED object SAVED, so no UPDATE is
            ' sent.
            If lExpressType <> value Then
                lExpressType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StatusExpress() As Integer
        Get
            Return lStatusExpress
        End Get
        Set(ByVal value As Integer)
            If lStatusExpress <> value Then
                lStatusExpress = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressCode() As String
        Get
            Return strExpressCode
        End Get
        Set(ByVal value As String)
            If strExpressCode <> value Then
                strExpressCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressCorpNo() As String
        Get
            Return strExpressCorpNo
        End Get
        Set(ByVal value As String)
            If strExpressCorpNo <> value Then
                strExpressCorpNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PayType() As Integer
        Get
            Return lPayType
        End Get
        Set(ByVal value As Integer)
            If lPayType <> value Then
                lPayType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal value As Decimal)
            If cFeeAmount <> value Then
                cFeeAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal value As String)
            If strCustomerName <> value Then
                strCustomerName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal value As String)
            If strContactor <> value Then
                strContactor = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal value As String)
            If strTel <> value Then
                strTel = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal value As String)
            If strFax <> value Then
                strFax = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal value As String)
            If strAddress <> value Then
                strAddress = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property City() As String
        Get
            Return strCity
        End Get
        Set(ByVal value As String)
            If strCity <> value Then
                strCity = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal value As String)
            If strDescription <> value Then
                strDescription = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressNote() As String
        Get
            Return strExpressNote
        End Get
        Set(ByVal value As String)
            If strExpressNote <> value Then
                strExpressNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressNo() As String
        Get
            Return strExpressNo
        End Get
        Set(ByVal value As String)
            If strExpressNo <> value Then
                strExpressNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '--------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Fills the fields from the row with the given key, or with the current ExpressID when
        ' none is passed. A negative key returns False at once with no message and no reset. Any
        ' other failure, including a missing row, clears the object through ClearData, so it ends
        ' NEWED with ExpressID -1.
        On Error GoTo L1
        Dim bResult As Boolean
        If lKey < 0 Then lKey = lExpressID
        If lKey < 0 Then Return False '无查找条件返回.

        bResult = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB does not read ExpressID, so the key is stored here, and only after
            ' the row was found and read.
            If LoadDataFromDB(lKey) = True Then
                lExpressID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marked SAVED after loading, so a later setter turns it UPDATED and SaveToDB then
        ' rewrites this row.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVED
        Return bResult
L1:
        Call ClearData(False)
        ' Text already set, such as the connection message, is kept, and the ErrorToString() text
        ' is added after it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '装载一个已存的数据到当前对象,属性成为新增模式,并且设法保存时新建一个记录.
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean
        If lKey < 0 Then lKey = lExpressID
        If lKey < 0 Then Return False '无查找条件返回.
        ' Copying the record already loaded and unchanged needs no reload. Switching to NEWED is
        ' enough once ExpressID is -1; SaveToDB sets the inserted one. An UPDATED object with
        ' this key is reloaded instead, dropping its unsaved edits.
        If lKey = lExpressID And lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVED Then
            lExpressID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEWED
            Return True
        End If
        ' If the load fails, LoadFromDB has already run ClearData. The object is left NEWED with
        ' default fields, not with the data it held before the call.
        bResult = Me.LoadFromDB(lKey)
        If bResult = False Then Return False
        ' The loaded ExpressCode is kept, so SetFlowNo will not generate a new one when the copy
        ' is inserted. Only a copy whose code is empty gets a fresh number.
        lExpressID = -1
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEWED
        Return True
    End Function

    '保存一个类到数据库中
    Public Function SaveToDB() As Boolean
        ' Writes according to lObjStatus. NEWED inserts and takes the new key, UPDATED rewrites
        ' the row named by ExpressID, SAVED returns True with no database call, and any other
        ' status such as NOUSED fails with a message. A failed save does not clear the fields, so
        ' the values can be saved again.
        On Error GoTo L1
        Dim bResult As Boolean

        If G_objService.DB_IsConnect Then
            '判断新增与更新
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OBJ_NEWED   '新增
                    ' Runs before the INSERT text is built, so a generated ExpressCode is part of
                    ' the inserted row.
                    Call SetFlowNo()
                    Dim sSQL As String
                    sSQL = Me.GetInsertSQL
                    ' The returned ID becomes the object's key at once. A result of 0 or less is
                    ' treated as a failed insert, the status stays NEWED, and that result remains
                    ' in ExpressID.
                    lExpressID = G_objService.DB_GetInsertID(sSQL, False)
                    If lExpressID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVED
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_UPDATED   '更新
                    Dim sSQL As String
                    sSQL = Me.GetUpdateSQL
                    ' The UPDATE is keyed on lExpressID, so the object must hold the key of an
                    ' existing row, as after LoadFromDB or a successful insert.
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_SAVED
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_SAVED
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '删除指定的数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Removes the row with the given key, or with the current ExpressID when none is passed.
        ' On success it resets this object through ClearData even when the key named a different
        ' row. A negative key fails with a prompt message before any database call.
        On Error GoTo L1
        If lKey < 0 Then lKey = lExpressID
        If lKey < 0 Then
            Dim bNoKey As Boolean = False
            strErrorMsg = "请输入编号!"
            Return bNoKey
        End If

        Dim sSQL As String
        Dim bResult As Boolean '执行的结果
        bResult = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer placed bare in the text; key 42 gives "Delete From SvcExpress
            ' Where ExpressID= 42".
            sSQL = "Delete From SvcExpress Where ExpressID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQL, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEWED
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
        ' ClearData sets NEWED and ExpressID -1 again, so the object can be filled and saved as a
        ' new row. A failed delete skips this and keeps the fields.
        Call ClearData(False)
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row with the given key into the fields without touching ExpressID or the status,
    ''' which LoadFromDB sets. With no row it closes the recordset and returns False without a
    ''' message. A read error appends its text and closes the recordset if it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRecordset As ADODB.Recordset
        Dim bResult As Boolean
        objRecordset = G_objService.DB_ExecSelectSQL("Select * From SvcExpress Where ExpressID = " & lKey, False)
        If objRecordset.EOF Then
            objRecordset.Close()
            Return False
        Else
            bResult = True
        End If

        With objRecordset
            ' Each column is read by name. Numbers go through SB_MyVal before CInt or CDec,
            ' strings through SB_MyTrim, and dates through DB_MyDate.
            lExpressType = CInt(G_objService.SB_MyVal(.Fields("ExpressType").Value))
            lStatusExpress = CInt(G_objService.SB_MyVal(.Fields("StatusExpress").Value))
            strExpressCode = G_objService.SB_MyTrim(.Fields("ExpressCode").Value)
            strExpressCorpNo = G_objService.SB_MyTrim(.Fields("ExpressCorpNo").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            lPayType = CInt(G_objService.SB_MyVal(.Fields("PayType").Value))
            cFeeAmount = CDec(G_objService.SB_MyVal(.Fields("FeeAmount").Value))
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strCustomerName = G_objService.SB_MyTrim(.Fields("CustomerName").Value)
            strContactor = G_objService.SB_MyTrim(.Fields("Contactor").Value)
            strTel = G_objService.SB_MyTrim(.Fields("Tel").Value)
            strFax = G_objService.SB_MyTrim(.Fields("Fax").Value)
            strAddress = G_objService.SB_MyTrim(.Fields("Address").Value)
            strCity = G_objService.SB_MyTrim(.Fields("City").Value)
            strDescription = G_objService.SB_MyTrim(.Fields("Description").Value)
            strExpressNote = G_objService.SB_MyTrim(.Fields("ExpressNote").Value)
            lOverFlag = CInt(G_objService.SB_MyVal(.Fields("OverFlag").Value))
            strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)
            dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
            strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
            strSectionNo = G_objService.SB_MyTrim(.Fields("SectionNo").Value)
            strExpressNo = G_objService.SB_MyTrim(.Fields("ExpressNo").Value)
        End With
        objRecordset.Close()
        Return bResult
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is still Nothing if DB_ExecSelectSQL itself raised the error, so it is
        ' tested before its state is read.
        If Not objRecordset Is Nothing AndAlso objRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then objRecordset.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE of every column except ExpressID, keyed on lExpressID. Numbers are placed
    ''' bare, and text fields pass through SB_FormatSQLString inside single quotes. With ExpressType
    ''' 2 and City "Shanghai", the text holds ExpressType=2, and later City='Shanghai',.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim sSQL As String
        sSQL = "Update SvcExpress Set "
        sSQL = sSQL & "ExpressType=" & lExpressType & ","
        sSQL = sSQL & "StatusExpress=" & lStatusExpress & ","
        sSQL = sSQL & "ExpressCode='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        sSQL = sSQL & "ExpressCorpNo='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        ' Dates use a fixed yyyy-MM-dd HH:mm:ss pattern, so a cleared date gives
        ' MakingDate='1900-01-01 00:00:00'.
        sSQL = sSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        sSQL = sSQL & "PayType=" & lPayType & ","
        sSQL = sSQL & "FeeAmount=" & cFeeAmount & ","
        sSQL = sSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        sSQL = sSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        sSQL = sSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        sSQL = sSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        sSQL = sSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        sSQL = sSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        sSQL = sSQL & "City='" & G_objService.SB_FormatSQLString(strCity) & "',"
        sSQL = sSQL & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        sSQL = sSQL & "ExpressNote='" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
        sSQL = sSQL & "OverFlag=" & lOverFlag & ","
        sSQL = sSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        sSQL = sSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sSQL = sSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The last column has no trailing comma because the WHERE clause follows directly.
        sSQL = sSQL & "ExpressNo='" & G_objService.SB_FormatSQLString(strExpressNo) & "'"
        sSQL = sSQL & " Where ExpressID=" & lExpressID
        Return sSQL
    End Function

    ''' <summary>
    ''' Lists 23 columns and then 23 values in the same order, so adding or moving a field means
    ''' changing both lists together. ExpressID is left out, and SaveToDB obtains it from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim sSQL As String
        sSQL = "Insert Into SvcExpress ("
        sSQL = sSQL & "ExpressType,"
        sSQL = sSQL & "StatusExpress,"
        sSQL = sSQL & "ExpressCode,"
        sSQL = sSQL & "ExpressCorpNo,"
        sSQL = sSQL & "MakingDate,"
        sSQL = sSQL & "MakingPersonNo,"
        sSQL = sSQL & "PayType,"
        sSQL = sSQL & "FeeAmount,"
        sSQL = sSQL & "CustomerNo,"
        sSQL = sSQL & "CustomerName,"
        sSQL = sSQL & "Contactor,"
        sSQL = sSQL & "Tel,"
        sSQL = sSQL & "Fax,"
        sSQL = sSQL & "Address,"
        sSQL = sSQL & "City,"
        sSQL = sSQL & "Description,"
        sSQL = sSQL & "ExpressNote,"
        sSQL = sSQL & "OverFlag,"
        sSQL = sSQL & "OverPersonNo,"
        sSQL = sSQL & "OverDate,"
        sSQL = sSQL & "DepartmentNo,"
        sSQL = sSQL & "SectionNo,"
        sSQL = sSQL & "ExpressNo"
        sSQL = sSQL & ") Values("
        sSQL = sSQL & lExpressType & ","
        sSQL = sSQL & lStatusExpress & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        sSQL = sSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        sSQL = sSQL & lPayType & ","
        ' FeeAmount goes in unquoted like the integer fields, so a fee of 12.5 appears as 12.5 in
        ' the value list.
        sSQL = sSQL & cFeeAmount & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
        sSQL = sSQL & lOverFlag & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        sSQL = sSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strExpressNo) & "'"
        sSQL = sSQL & ")"
        Return sSQL
    End Function

    '清空目前所有的属性值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets every field and returns the object to NEWED with ExpressID -1. LoadFromDB relies
        ' on this after a failed load, and Delete after a removal. The status is set first, so
        ' nothing here goes through the property setters or ChangeObjStatus.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEWED   '新增

        lExpressID = -1
        lExpressType = 0
        lStatusExpress = 0
        strExpressCode = ""
        strExpressCorpNo = ""
        ' The 1900-01-01 default is what SaveToDB writes for a date that was never set.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lPayType = 0
        cFeeAmount = 0
        strCustomerNo = ""
        strCustomerName = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCity = ""
        strDescription = ""
        strExpressNote = ""
        lOverFlag = 0
        strOverPersonNo = ""
        dtOverDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strSectionNo = ""
        strExpressNo = ""
    End Sub

    '设置初始值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '改变对象的状态
    Private Sub ChangeObjStatus()
        ' Only SAVED moves, to UPDATED. NEWED stays NEWED so a new object is still inserted,
        ' UPDATED stays as it is, and NOUSED is left alone so SaveToDB keeps rejecting it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEWED   '新增  (不动)

            Case SysConst.SysObjStatusConstants.OBJ_UPDATED   '更新  (不动)

            Case SysConst.SysObjStatusConstants.OBJ_SAVED   '保存
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_UPDATED   '更新

            Case SysConst.SysObjStatusConstants.OBJ_NOUSED   '空白 (无动作)

        End Select
    End Sub

    ''' <summary>
    ''' Fills ExpressCode only when it is empty, using G_objService.FL_GenerateFlowNo. An empty
    ''' result leaves the code empty and the insert still runs. The field is written directly, so
    ''' the status does not change.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim sTmp As String
        If strExpressCode = "" Then
            sTmp = G_objService.FL_GenerateFlowNo(3000, "")
            If sTmp <> "" Then strExpressCode = sTmp
        End If
    End Sub

End Class
