' Maps one row of the MyStoreInPreMain table onto an object with a small status machine, and can
' turn a stored row into a stock-in header with its items. Each field setter except
' MyInPreMainID's marks a loaded object as Changed through ChangeObjStatus. SaveToDB then chooses
' INSERT, UPDATE or no SQL from that status. LoadFromDB, CopyFromDB, Delete and ClearData move the
' object between the New and Load states. All database work goes through G_objService, so
' SetService must succeed first, and LoadFromDB, SaveToDB and Delete report failure as False plus
' text in ErrorMessage.
Option Explicit On

Imports CalvoBex

Public Class MyStoreInPreMain

    ''' <summary>
    ''' Drives SaveToDB: New means insert, Changed means update, Load means nothing to write, and
    ''' any other value (such as Deleted) makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only ever appended to, never reset in this class, so after several failed calls ErrorMessage
    ''' holds all of their texts one after another.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key; -1 means the object has no stored row. It is the fallback key for LoadFromDB,
    ''' CopyFromDB and Delete, and the WHERE value in GetUpdateSQL.
    ''' </summary>
    Private lMyInPreMainID As Integer
    Private strPreStoreCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strDepartmentNo As String
    Private lPreStoreQuantity As Integer
    Private strPreStorePackage As String
    Private strPreStorePackageNo As String
    Private lPreStoreStatus As Integer
    Private strPreStoreDescrption As String
    Private strPreStoreNote As String
    Private strPreStoreBadNote As String
    Private lCommitFlag As Integer
    Private dtCommitDate As Date
    Private strCommitPersonNo As String
    Private lConfirmFlag As Integer
    Private dtConfirmDate As Date
    Private strConfirmPersonNo As String
    Private strVendorNo As String
    Private cVendorFee As Decimal
    Private strWareHouseNo As String

    ''' <summary>
    ''' A new object starts cleared: ID -1 and status New, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service in the shared G_objService only when it reports a live connection; on
    ''' False the previous service is kept. Every other database call in this class reads
    ''' G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets callers force a status directly, bypassing ChangeObjStatus, for example to make
    ''' SaveToDB skip or repeat a write.
    ''' </summary>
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
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data fields, setting the key does not mark the object Changed; assign it before
    ''' LoadFromDB or Delete to pick a row without passing a key.
    ''' </summary>
    Public Property MyInPreMainID() As Integer
        Get
            Return lMyInPreMainID
        End Get
        Set(ByVal Value As Integer)
            lMyInPreMainID = Value
        End Set
    End Property
    Public Property PreStoreCode() As String
        Get
            Return strPreStoreCode
        End Get
        Set(ByVal Value As String)
            ' The value is compared first, so assigning an equal value leaves a loaded object in
            ' Load and SaveToDB writes nothing. Each setter below follows the same pattern.
            If strPreStoreCode <> Value Then
                strPreStoreCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStoreQuantity() As Integer
        Get
            Return lPreStoreQuantity
        End Get
        Set(ByVal Value As Integer)
            If lPreStoreQuantity <> Value Then
                lPreStoreQuantity = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStorePackage() As String
        Get
            Return strPreStorePackage
        End Get
        Set(ByVal Value As String)
            If strPreStorePackage <> Value Then
                strPreStorePackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStorePackageNo() As String
        Get
            Return strPreStorePackageNo
        End Get
        Set(ByVal Value As String)
            If strPreStorePackageNo <> Value Then
                strPreStorePackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStoreStatus() As Integer
        Get
            Return lPreStoreStatus
        End Get
        Set(ByVal Value As Integer)
            If lPreStoreStatus <> Value Then
                lPreStoreStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStoreDescrption() As String
        Get
            Return strPreStoreDescrption
        End Get
        Set(ByVal Value As String)
            If strPreStoreDescrption <> Value Then
                strPreStoreDescrption = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStoreNote() As String
        Get
            Return strPreStoreNote
        End Get
        Set(ByVal Value As String)
            If strPreStoreNote <> Value Then
                strPreStoreNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreStoreBadNote() As String
        Get
            Return strPreStoreBadNote
        End Get
        Set(ByVal Value As String)
            If strPreStoreBadNote <> Value Then
                strPreStoreBadNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VendorNo() As String
        Get
            Return strVendorNo
        End Get
        Set(ByVal Value As String)
            If strVendorNo <> Value Then
                strVendorNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VendorFee() As Decimal
        Get
            Return cVendorFee
        End Get
        Set(ByVal Value As Decimal)
            If cVendorFee <> Value Then
                cVendorFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A key of -1 means "use the current MyInPreMainID"; if that is also negative, False is
    ''' returned and nothing else changes.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMyInPreMainID
        If lKey < 0 Then Return False

        LoadFromDB = False
        ' The object only becomes Load and takes the new key after LoadDataFromDB finds the row; a
        ' missing row or an error goes to L1.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lMyInPreMainID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Status is set after the fields, because LoadDataFromDB writes the private fields
        ' directly and so never passes through ChangeObjStatus.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad
        Exit Function

L1:
        ' A failed load clears the whole object, so any unsaved edits from before the call are
        ' lost and the status returns to New with ID -1.
        Call ClearData(False)
        ' ErrorToString() adds the text of the current runtime error, after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns a stored record into an unsaved copy, so the next SaveToDB inserts a new row. If the
    ''' key is already loaded, only the ID is set to -1 and the status flips to New. Otherwise the row
    ''' is loaded and the ID set to -1. PreStoreCode is cleared, so SetFlowNo gives the copy a new code.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key fallback as LoadFromDB: a missing or negative key uses the current ID, and -1
        ' in both places returns False.
        If lKey < 0 Then lKey = lMyInPreMainID
        If lKey < 0 Then Return False

        ' The shortcut applies only when this object already holds that row unchanged. If it holds
        ' edits (status Changed), the row is reloaded from the database and those edits are
        ' discarded.
        If lKey = lMyInPreMainID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad Then
            lMyInPreMainID = -1
            strPreStoreCode = ""
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            If LoadFromDB(lKey) Then
                lMyInPreMainID = -1
                strPreStoreCode = ""
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status. Example: a new object with a blank code gets a
    ''' flow number, is inserted, takes the key returned by the database (say 57) and becomes Load.
    ''' A second call with no edits then returns True without running SQL.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
                ' The code must be assigned before GetInsertSQL builds the statement, because the
                ' INSERT carries strPreStoreCode.
                Call SetFlowNo()
                strSQL = GetInsertSQL()
                ' The key is not in the INSERT column list; it comes back from DB_GetInsertID. On
                ' failure this non-positive value is still stored in lMyInPreMainID and the status
                ' stays New.
                lMyInPreMainID = G_objService.DB_GetInsertID(strSQL, False)
                If lMyInPreMainID > 0 Then
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case SysConst.SysObjStatusConstants.SysObjStatusChanged
                strSQL = GetUpdateSQL()
                ' The UPDATE matches the row by lMyInPreMainID, so a Changed object must already
                ' hold the key of a stored row.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            Case SysConst.SysObjStatusConstants.SysObjStatusLoad
                SaveToDB = True
            ' Deleted or any other status cannot be written; the call fails with a status error
            ' message.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes the row with the given key, or with the current ID when no key is passed. Even when
    ''' another key is passed, a successful delete also clears this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative key returns False with a message, before any database access.
        If lKey < 0 Then lKey = lMyInPreMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String = "Delete From MyStoreInPreMain Where MyInPreMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Marks the object New, so a later SaveToDB after edits would insert a fresh row.
                ' ClearData below then resets the fields as well.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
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

        Call ClearData(False)
        Exit Function

' The failure path does not clear the object, so its fields and status stay as they were before
' the call.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key into the private fields. It returns False with no error text when the
    ''' row does not exist, and leaves the fields untouched in that case.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsTmp As ADODB.Recordset

        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MyStoreInPreMain Where MyInPreMainID = " & lKey, False)

        ' An empty result is closed here, before returning, so the recordset is not left open.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Values pass through the service helpers SB_MyTrim, DB_MyDate and SB_MyVal instead of
        ' being assigned raw from the field values.
        strPreStoreCode = G_objService.SB_MyTrim(rsTmp.Fields("PreStoreCode").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        lPreStoreQuantity = G_objService.SB_MyVal(rsTmp.Fields("PreStoreQuantity").Value)
        strPreStorePackage = G_objService.SB_MyTrim(rsTmp.Fields("PreStorePackage").Value)
        strPreStorePackageNo = G_objService.SB_MyTrim(rsTmp.Fields("PreStorePackageNo").Value)
        lPreStoreStatus = G_objService.SB_MyVal(rsTmp.Fields("PreStoreStatus").Value)
        strPreStoreDescrption = G_objService.SB_MyTrim(rsTmp.Fields("PreStoreDescrption").Value)
        strPreStoreNote = G_objService.SB_MyTrim(rsTmp.Fields("PreStoreNote").Value)
        strPreStoreBadNote = G_objService.SB_MyTrim(rsTmp.Fields("PreStoreBadNote").Value)
        lCommitFlag = G_objService.SB_MyVal(rsTmp.Fields("CommitFlag").Value)
        dtCommitDate = G_objService.DB_MyDate(rsTmp.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("CommitPersonNo").Value)
        lConfirmFlag = G_objService.SB_MyVal(rsTmp.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(rsTmp.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("ConfirmPersonNo").Value)
        strVendorNo = G_objService.SB_MyTrim(rsTmp.Fields("VendorNo").Value)
        ' SB_MyVal's result is converted with CDec so the fee is kept as a Decimal like the other
        ' money value.
        cVendorFee = CDec(G_objService.SB_MyVal(rsTmp.Fields("VendorFee").Value))
        strWareHouseNo = G_objService.SB_MyTrim(rsTmp.Fields("WareHouseNo").Value)
        rsTmp.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The check on Nothing covers a query call that failed before a recordset was assigned;
        ' only a recordset that is still open is closed.
        If rsTmp IsNot Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites every data column from the fields, matching the row by the
    ''' current key. Text values go through SB_FormatSQLString before being quoted, and numbers are
    ''' added unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MyStoreInPreMain Set "
        strSQL = strSQL & "PreStoreCode='" & G_objService.SB_FormatSQLString(strPreStoreCode) & "',"
        ' Dates are written as 'yyyy-MM-dd', so any time of day held in the Date is not saved.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "PreStoreQuantity=" & lPreStoreQuantity & ","
        strSQL = strSQL & "PreStorePackage='" & G_objService.SB_FormatSQLString(strPreStorePackage) & "',"
        strSQL = strSQL & "PreStorePackageNo='" & G_objService.SB_FormatSQLString(strPreStorePackageNo) & "',"
        strSQL = strSQL & "PreStoreStatus=" & lPreStoreStatus & ","
        strSQL = strSQL & "PreStoreDescrption='" & G_objService.SB_FormatSQLString(strPreStoreDescrption) & "',"
        strSQL = strSQL & "PreStoreNote='" & G_objService.SB_FormatSQLString(strPreStoreNote) & "',"
        strSQL = strSQL & "PreStoreBadNote='" & G_objService.SB_FormatSQLString(strPreStoreBadNote) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "VendorNo='" & G_objService.SB_FormatSQLString(strVendorNo) & "',"
        strSQL = strSQL & "VendorFee=" & cVendorFee & ","
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        strSQL = strSQL & " Where MyInPreMainID=" & lMyInPreMainID

        Return strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT with every data column except the key. The Values list must stay in the
    ''' same order as the column list; adding a column means changing both parts here and
    ''' GetUpdateSQL.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MyStoreInPreMain ("
        strSQL = strSQL & "PreStoreCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "PreStoreQuantity,"
        strSQL = strSQL & "PreStorePackage,"
        strSQL = strSQL & "PreStorePackageNo,"
        strSQL = strSQL & "PreStoreStatus,"
        strSQL = strSQL & "PreStoreDescrption,"
        strSQL = strSQL & "PreStoreNote,"
        strSQL = strSQL & "PreStoreBadNote,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "VendorNo,"
        strSQL = strSQL & "VendorFee,"
        strSQL = strSQL & "WareHouseNo"
        strSQL = strSQL & ") Values("
        ' Values are quoted and formatted the same way as in GetUpdateSQL, so an insert and an
        ' update of the same data store the same text.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lPreStoreQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStorePackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStorePackageNo) & "',"
        strSQL = strSQL & lPreStoreStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreDescrption) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreBadNote) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVendorNo) & "',"
        strSQL = strSQL & cVendorFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value, the key to -1 and the status to New. LoadFromDB and
    ''' Delete call it, so it must reset any new field that is added.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

        lMyInPreMainID = -1
        strPreStoreCode = ""
        ' The date fields get a fixed placeholder through an implicit string-to-Date conversion,
        ' because a Date cannot be empty. That placeholder is what gets saved if the caller never
        ' sets the date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strDepartmentNo = ""
        lPreStoreQuantity = 0
        strPreStorePackage = ""
        strPreStorePackageNo = ""
        lPreStoreStatus = 0
        strPreStoreDescrption = ""
        strPreStoreNote = ""
        strPreStoreBadNote = ""
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
        strVendorNo = ""
        cVendorFee = 0
        strWareHouseNo = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Called by every data setter after a real change. Only Load moves to Changed; a New object
    ''' stays New so it is still inserted, and Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
        Case SysConst.SysObjStatusConstants.SysObjStatusNew
            '新建对象的属性改变不变
        Case SysConst.SysObjStatusConstants.SysObjStatusChanged
            '已变化对象的属性改变不变
        Case SysConst.SysObjStatusConstants.SysObjStatusLoad
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChanged
        Case SysConst.SysObjStatusConstants.SysObjStatusDeleted
            '已删除对象的属性改变不变
        End Select
    End Sub

    ''' <summary>
    ''' Fills PreStoreCode from the service's flow-number generator only when the code is blank, so
    ''' a code set by the caller, or one kept from an earlier insert, is left alone.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String

        If strPreStoreCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(1255, "")
            ' An empty result from the generator leaves the code blank, and the insert still goes
            ' ahead with an empty code.
            If strFlowNo <> "" Then
                strPreStoreCode = strFlowNo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the stored VendorFee of one row as the sum of PreItAmountPrice over its
    ''' MyStoreInPreItem rows. Only the database changes; cVendorFee in memory keeps its old value
    ''' until the row is loaded again.
    ''' </summary>
    Public Function CaculateTotalFee(Optional ByVal lMainID As Integer = -1) As Boolean
        Dim strSQL As String

        ' Unlike the other key fallbacks, zero also counts as missing here, so both 0 and -1 fall
        ' back to the current ID.
        If lMainID <= 0 Then
            lMainID = lMyInPreMainID
        End If
        If lMainID <= 0 Then
            Return False
        End If

        ' With no item rows, SUM returns NULL under standard SQL, so the column is set to NULL
        ' rather than 0.
        strSQL = "Update MyStoreInPreMain Set VendorFee=" & _
            "(Select Sum(PreItAmountPrice) From MyStoreInPreItem Where MyStoreInPreItem.MyInPreMainID=MyStoreInPreMain.MyInPreMainID)" & _
            " Where MyStoreInPreMain.MyInPreMainID=" & lMainID.ToString
        Return G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function

    ''' <summary>
    ''' Loads the given row into this object, replacing its current state, and creates a stock-in
    ''' header from it. Each of its item rows is then converted under that new header. Returns -1 if
    ''' the row cannot be loaded.
    ''' </summary>
    Public Function MakeToStoreInMain(ByVal lMainID As Integer) As Integer
        ' LoadFromDB has already cleared the object and set its own message on failure; this line
        ' replaces that message with a fixed one.
        If Not LoadFromDB(lMainID) Then
            strErrorMsg = "装载lMainID错误!"
            Return -1
        End If
        Dim objStoreInMain As New MyStoreInMain
        objStoreInMain.SetService(G_objService)
        ' Both dates are set to today and both person numbers come from the service's logged-in
        ' person parameter. Only department, vendor and warehouse are copied from this row.
        objStoreInMain.MakingDate = Today
        objStoreInMain.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysServParaConstants.SysServPersonNoPara)
        objStoreInMain.StoreDate = Today
        objStoreInMain.StorePersonNo = G_objService.LG_GetParaStr(SysConst.SysServParaConstants.SysServPersonNoPara)
        objStoreInMain.DepartmentNo = strDepartmentNo
        objStoreInMain.VendorNo = strVendorNo
        objStoreInMain.WareHouseNo = strWareHouseNo
        ' Items are converted only after the header is saved, because each item needs the header's
        ' MyInMainID.
        If objStoreInMain.SaveToDB Then
            ' One item object is reused for every row; ClearData between rows makes sure no values
            ' from the previous row carry over.
            Dim objStoreInItem As New MyStoreInPreItem
            objStoreInItem.SetService(G_objService)

            ' Only item IDs are selected; MakeToStoreInItem receives each item ID together with
            ' the new header ID.
            Dim rs As ADODB.Recordset = _
                G_objService.DB_ExecSelectSQL( _
                    "Select MyInPreItemID From MyStoreInPreItem Where MyInPreMainID=" & lMainID.ToString, False)
            Do While Not rs.EOF
                objStoreInItem.ClearData(False)
                objStoreInItem.MakeToStoreInItem(CInt(rs.Fields("MyInPreItemID").Value), objStoreInMain.MyInMainID)
                rs.MoveNext()
            Loop
        End If
        ' Returns the header's MyInMainID as it stands after the save attempt, whether or not the
        ' items were converted.
        Return objStoreInMain.MyInMainID
    End Function
End Class
