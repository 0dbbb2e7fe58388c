' Keeps one MTOilCard table row in memory as private fields, with a status flag that decides how
' the row is written back. The usual sequence is: SetService hands in a connected service, and
' LoadFromDB or CopyFromDB fills the fields. Property setters then move a loaded object from
' oscNormal to oscEdit. SaveToDB issues an Insert for oscNew or an Update for oscEdit, and either
' path returns the object to oscNormal. Delete removes a row by key and resets the fields. The
' database methods read G_objService and report failure by returning False, with text added to
' ErrorMessage.
Imports CalvoBex


Public Class MTOilCard
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB. oscNew inserts, oscEdit updates, oscNormal does nothing, and any other
    ''' value fails. ClearData, LoadFromDB, CopyFromDB, Delete, SaveToDB and ChangeObjStatus all
    ''' change it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Most error paths append to this rather than replace it, so text from earlier failed calls
    ''' stays until a caller resets it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    '对象的属性定义、加载、检查
    Private strOilCardNo As String
    Private strOilCardNameC As String
    Private strRemberCode As String
    Private strOilCardNameE As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strDepartmentNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01. Both generated SQL statements write it as a quoted
    ''' 'yyyy-MM-dd HH:mm:ss' literal.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String
    Private lCardType As Integer
    Private strBankCode As String
    Private strBankName As String
    Private strOfficeAdress As String
    Private strContactPerson As String
    Private cBalanceFee As Decimal
    Private lCardStatusType As Integer


    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a fresh object starts as oscNew with an empty key
    ''' and every other field at its blank default.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a live connection; on False the previous
    ''' G_objService stays in place. Every load, save and delete reads G_objService, so a connected
    ''' service must be in place before those calls.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Assigning here skips ChangeObjStatus. For example, setting oscNew on a loaded object makes
    ''' the next SaveToDB try an Insert, which fails if the key already exists.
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

    ''' <summary>
    ''' Callers read this after a False result and can assign an empty string to reset the
    ''' accumulated text.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the setters below, this one doesn't call ChangeObjStatus, so changing only the key
    ''' leaves the status as it was. The next Update's Where clause uses whatever key is set at that
    ''' time.
    ''' </summary>
    Public Property OilCardNo() As String
        Get
            Return strOilCardNo
        End Get
        Set(ByVal Value As String)
            strOilCardNo = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter and every one after it mark the object edited only when the value really
    ''' differs. Assigning the same value keeps oscNormal. In VB string comparison, Nothing equals
    ''' an empty string, so swapping one for the other doesn't count as a change.
    ''' </summary>
    Public Property OilCardNameC() As String
        Get
            Return Me.strOilCardNameC
        End Get
        Set(ByVal Value As String)
            If Me.strOilCardNameC <> Value Then
                Me.strOilCardNameC = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return Me.strRemberCode
        End Get
        Set(ByVal Value As String)
            If Me.strRemberCode <> Value Then
                Me.strRemberCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OilCardNameE() As String
        Get
            Return Me.strOilCardNameE
        End Get
        Set(ByVal Value As String)
            If Me.strOilCardNameE <> Value Then
                Me.strOilCardNameE = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag <> Value Then
                Me.lValidFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            Return Me.lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lDeleteFlag <> Value Then
                Me.lDeleteFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Return Me.strNote
        End Get
        Set(ByVal Value As String)
            If Me.strNote <> Value Then
                Me.strNote = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return Me.lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If Me.lSubLevel <> Value Then
                Me.lSubLevel = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return Me.strFatherNo
        End Get
        Set(ByVal Value As String)
            If Me.strFatherNo <> Value Then
                Me.strFatherNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return Me.strStandarCode
        End Get
        Set(ByVal Value As String)
            If Me.strStandarCode <> Value Then
                Me.strStandarCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            Return Me.strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNo <> Value Then
                Me.strDepartmentNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return Me.strSectionNo
        End Get
        Set(ByVal Value As String)
            If Me.strSectionNo <> Value Then
                Me.strSectionNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dates are compared by value. Setting the identical date and time leaves the status
    ''' unchanged.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate <> Value Then
                Me.dtMakingDate = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Me.strMakingPersonNo <> Value Then
                Me.strMakingPersonNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return Me.strClassNo
        End Get
        Set(ByVal Value As String)
            If Me.strClassNo <> Value Then
                Me.strClassNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CardType() As Integer
        Get
            Return Me.lCardType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCardType <> Value Then
                Me.lCardType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BankCode() As String
        Get
            Return Me.strBankCode
        End Get
        Set(ByVal Value As String)
            If Me.strBankCode <> Value Then
                Me.strBankCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BankName() As String
        Get
            Return Me.strBankName
        End Get
        Set(ByVal Value As String)
            If Me.strBankName <> Value Then
                Me.strBankName = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OfficeAdress() As String
        Get
            Return Me.strOfficeAdress
        End Get
        Set(ByVal Value As String)
            If Me.strOfficeAdress <> Value Then
                Me.strOfficeAdress = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactPerson() As String
        Get
            Return Me.strContactPerson
        End Get
        Set(ByVal Value As String)
            If Me.strContactPerson <> Value Then
                Me.strContactPerson = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison is numeric, so 5 and 5.00 count as equal and don't mark the object
    ''' edited.
    ''' </summary>
    Public Property BalanceFee() As Decimal
        Get
            Return Me.cBalanceFee
        End Get
        Set(ByVal Value As Decimal)
            If Me.cBalanceFee <> Value Then
                Me.cBalanceFee = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CardStatusType() As Integer
        Get
            Return Me.lCardStatusType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCardStatusType <> Value Then
                Me.lCardStatusType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The key defaults to the current OilCardNo. If both are empty it returns False before the
    ''' error handler can clear anything, so fields and ErrorMessage are left as they were.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As String = "") As Boolean
        On Error GoTo L1
        If lKey.Length = 0 Then lKey = Me.strOilCardNo

        If lKey.Length = 0 Then Return False

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False when no row matches or a read fails. Both cases go to
            ' L1, which wipes every field, including the key the caller had set.
            If Me.LoadDataFromDB(lKey) Then
                Me.strOilCardNo = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful read. Marking the object oscNormal here is what lets
        ' later setter calls switch it to oscEdit.
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNormal
        Exit Function
' The failure path resets the object to an empty oscNew state. It then appends ErrorToString(),
' the text for the current Err, to any message already set.
L1:
        ClearData()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. Field values are kept, the key is blanked and
    ''' the status becomes oscNew, so a new key must be set before SaveToDB. For example, after
    ''' loading "A", CopyFromDB("A") does no read; OilCardNo then becomes "B", and SaveToDB inserts
    ''' a row B with A's values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As String = "") As Boolean
        If lKey.Length = 0 Then lKey = Me.strOilCardNo
        If lKey.Length = 0 Then Return False
        ' When the key is the card already loaded and unchanged, no reload happens; as on the
        ' reload path, OilCardNo is blanked and the status flips to oscNew.
        If (lKey = strOilCardNo) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNormal) Then
            Me.strOilCardNo = ""
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNew
            Return True
        End If
        ' If the load fails, LoadFromDB has already cleared the fields. The object ends empty and
        ' oscNew, and this returns False.
        If LoadFromDB(lKey) Then
            Me.strOilCardNo = ""
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNew
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Behavior depends on lObjStatus. Only oscNew and oscEdit touch the database, and a successful
    ''' write sets the status back to oscNormal.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If Not G_objService.DB_IsConnect Then
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Select Case Me.lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.oscNew
                ' These two early exits replace ErrorMessage instead of appending to it, and they
                ' keep the status at oscNew so the caller can set a key and retry.
                If Me.strOilCardNo.Length = 0 Then
                    Me.strErrorMsg = "保存失败: 编号为空!"
                    Return False
                End If

                ' Checks for an existing row with this key before inserting. A duplicate stops the
                ' save with a message and no Insert is sent.
                If CheckKeyExist(Me.strOilCardNo) Then
                    Me.strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                    Return False
                End If

                Dim strCom As String

                strCom = GetInsertSQL()

                If G_objService.DB_ExecUpdateSQL(strCom, False) Then
                    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNormal
                    Return True
                Else
                    Me.strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            ' The Update rewrites every non-key column from the current fields, not only the ones
            ' that changed, and targets the row named by the current OilCardNo.
            Case CalvoBex.SysConst.SysObjStatusConstants.oscEdit
                Dim strCom As String

                strCom = GetUpdateSQL()

                If G_objService.DB_ExecUpdateSQL(strCom, False) Then
                    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNormal
                    Return True
                Else
                    Me.strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            ' Nothing has changed since the last load or save, so no SQL is sent and the call
            ' counts as success.
            Case CalvoBex.SysConst.SysObjStatusConstants.oscNormal
                Return True
            ' oscNoExist, or any other value set through ObjStatus, ends up here and fails.
            Case Else
                Me.strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select

        Exit Function
' Unlike LoadFromDB's handler, this one keeps all field values, so a failed save can be retried
' after the cause is fixed.
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key, which need not be this object's key. For example, Delete("X") on
    ''' an object holding "A" removes row X and still clears A's fields on success.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As String = "") As Boolean
        On Error GoTo L1
        If lKey.Length = 0 Then lKey = Me.strOilCardNo
        If lKey.Length = 0 Then
            Me.strErrorMsg = "请输入编号!"
            Return False
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strCom As String

            ' The key is passed through SB_FormatSQLString before it is placed between quotes,
            ' which is the same handling the loads and saves use.
            strCom = "Delete From MTOilCard Where OilCardNo= '" & G_objService.SB_FormatSQLString(lKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strCom, False) Then
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNew
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Runs only when the delete succeeded, leaving the object empty and oscNew. On failure the
        ' fields are kept.
        ClearData()
        Exit Function
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Returns False with fields untouched when no row matches. On a match it overwrites every
    ''' field from the row, using SB_MyTrim for text columns, SB_MyVal for numeric ones and
    ''' DB_MyDate for the date. It does not change lObjStatus.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As String) As Boolean
        On Error GoTo L0

        Dim objRs As ADODB.Recordset

        objRs = G_objService.DB_ExecSelectSQL("Select * From MTOilCard Where OilCardNo = '" & G_objService.SB_FormatSQLString(lKey) & "'", False)

        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        Else
            ' The result is set to True before the fields are read. If a field read raises, L0
            ' turns the result back to False with only some fields overwritten.
            LoadDataFromDB = True
        End If
        ' The key comes from the stored row here, and LoadFromDB then overwrites it with the
        ' lookup key it was given.
        Me.strOilCardNo = G_objService.SB_MyTrim(objRs.Fields("OilCardNo").Value)
        Me.strOilCardNameC = G_objService.SB_MyTrim(objRs.Fields("OilCardNameC").Value)
        Me.strRemberCode = G_objService.SB_MyTrim(objRs.Fields("RemberCode").Value)
        Me.strOilCardNameE = G_objService.SB_MyTrim(objRs.Fields("OilCardNameE").Value)
        Me.lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
        Me.lDeleteFlag = G_objService.SB_MyVal(objRs.Fields("DeleteFlag").Value)
        Me.strNote = G_objService.SB_MyTrim(objRs.Fields("Note").Value)
        Me.lSubLevel = G_objService.SB_MyVal(objRs.Fields("SubLevel").Value)
        Me.strFatherNo = G_objService.SB_MyTrim(objRs.Fields("FatherNo").Value)
        Me.strStandarCode = G_objService.SB_MyTrim(objRs.Fields("StandarCode").Value)
        Me.strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        Me.strSectionNo = G_objService.SB_MyTrim(objRs.Fields("SectionNo").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        Me.strClassNo = G_objService.SB_MyTrim(objRs.Fields("ClassNo").Value)
        Me.lCardType = G_objService.SB_MyVal(objRs.Fields("CardType").Value)
        Me.strBankCode = G_objService.SB_MyTrim(objRs.Fields("BankCode").Value)
        Me.strBankName = G_objService.SB_MyTrim(objRs.Fields("BankName").Value)
        Me.strOfficeAdress = G_objService.SB_MyTrim(objRs.Fields("OfficeAdress").Value)
        Me.strContactPerson = G_objService.SB_MyTrim(objRs.Fields("ContactPerson").Value)
        Me.cBalanceFee = G_objService.SB_MyVal(objRs.Fields("BalanceFee").Value)
        Me.lCardStatusType = G_objService.SB_MyVal(objRs.Fields("CardStatusType").Value)
        objRs.Close()

        Exit Function
' objRs is Nothing if the select itself raised, so the recordset is closed only when it exists and
' is still open.
L0:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one Update that sets all 21 non-key columns and matches the row by OilCardNo. Text
    ''' values go through SB_FormatSQLString inside single quotes. Integer and Decimal values are
    ''' concatenated without quotes, and the date is formatted and quoted.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQLCom As String

        strSQLCom = "Update MTOilCard Set "
        strSQLCom = strSQLCom & "OilCardNameC='" & G_objService.SB_FormatSQLString(Me.strOilCardNameC) & "',"
        strSQLCom = strSQLCom & "RemberCode='" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        strSQLCom = strSQLCom & "OilCardNameE='" & G_objService.SB_FormatSQLString(Me.strOilCardNameE) & "',"
        strSQLCom = strSQLCom & "ValidFlag=" & Me.lValidFlag & ","
        strSQLCom = strSQLCom & "DeleteFlag=" & Me.lDeleteFlag & ","
        strSQLCom = strSQLCom & "Note='" & G_objService.SB_FormatSQLString(Me.strNote) & "',"
        strSQLCom = strSQLCom & "SubLevel=" & Me.lSubLevel & ","
        strSQLCom = strSQLCom & "FatherNo='" & G_objService.SB_FormatSQLString(Me.strFatherNo) & "',"
        strSQLCom = strSQLCom & "StandarCode='" & G_objService.SB_FormatSQLString(Me.strStandarCode) & "',"
        strSQLCom = strSQLCom & "DepartmentNo='" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQLCom = strSQLCom & "SectionNo='" & G_objService.SB_FormatSQLString(Me.strSectionNo) & "',"
        ' The fixed pattern uses a 24-hour clock. For example, ClearData's default becomes
        ' '1900-01-01 00:00:00'.
        strSQLCom = strSQLCom & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLCom = strSQLCom & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQLCom = strSQLCom & "ClassNo='" & G_objService.SB_FormatSQLString(Me.strClassNo) & "',"
        strSQLCom = strSQLCom & "CardType=" & Me.lCardType & ","
        strSQLCom = strSQLCom & "BankCode='" & G_objService.SB_FormatSQLString(Me.strBankCode) & "',"
        strSQLCom = strSQLCom & "BankName='" & G_objService.SB_FormatSQLString(Me.strBankName) & "',"
        strSQLCom = strSQLCom & "OfficeAdress='" & G_objService.SB_FormatSQLString(Me.strOfficeAdress) & "',"
        strSQLCom = strSQLCom & "ContactPerson='" & G_objService.SB_FormatSQLString(Me.strContactPerson) & "',"
        strSQLCom = strSQLCom & "BalanceFee=" & Me.cBalanceFee & ","
        ' This is the last Set item, so it has no trailing comma. A new column added after it
        ' needs a comma added here.
        strSQLCom = strSQLCom & "CardStatusType=" & Me.lCardStatusType & ""
        ' The key is taken from strOilCardNo at the time the statement is built, which is why
        ' changing OilCardNo before an Update retargets it.
        strSQLCom = strSQLCom & " Where OilCardNo='" & G_objService.SB_FormatSQLString(Me.strOilCardNo) & "'"

        Return strSQLCom
    End Function

    ''' <summary>
    ''' Writes all 22 columns, the key included, using the same quoting rules as GetUpdateSQL.
    ''' SaveToDB calls it only after checking that the key is non-empty and not already stored.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQLCom As String

        ' The column list and the Values list must stay in the same order, 22 entries each. Adding
        ' or moving a column means changing both halves together.
        strSQLCom = "Insert Into MTOilCard ("
        strSQLCom = strSQLCom & "OilCardNo,"
        strSQLCom = strSQLCom & "OilCardNameC,"
        strSQLCom = strSQLCom & "RemberCode,"
        strSQLCom = strSQLCom & "OilCardNameE,"
        strSQLCom = strSQLCom & "ValidFlag,"
        strSQLCom = strSQLCom & "DeleteFlag,"
        strSQLCom = strSQLCom & "Note,"
        strSQLCom = strSQLCom & "SubLevel,"
        strSQLCom = strSQLCom & "FatherNo,"
        strSQLCom = strSQLCom & "StandarCode,"
        strSQLCom = strSQLCom & "DepartmentNo,"
        strSQLCom = strSQLCom & "SectionNo,"
        strSQLCom = strSQLCom & "MakingDate,"
        strSQLCom = strSQLCom & "MakingPersonNo,"
        strSQLCom = strSQLCom & "ClassNo,"
        strSQLCom = strSQLCom & "CardType,"
        strSQLCom = strSQLCom & "BankCode,"
        strSQLCom = strSQLCom & "BankName,"
        strSQLCom = strSQLCom & "OfficeAdress,"
        strSQLCom = strSQLCom & "ContactPerson,"
        strSQLCom = strSQLCom & "BalanceFee,"
        strSQLCom = strSQLCom & "CardStatusType"
        strSQLCom = strSQLCom & ") Values("
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strOilCardNo) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strOilCardNameC) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strOilCardNameE) & "',"
        strSQLCom = strSQLCom & Me.lValidFlag & ","
        strSQLCom = strSQLCom & Me.lDeleteFlag & ","
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strNote) & "',"
        strSQLCom = strSQLCom & Me.lSubLevel & ","
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strFatherNo) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strStandarCode) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strSectionNo) & "',"
        ' The same pattern as in the Update keeps inserted and updated dates in one text form.
        strSQLCom = strSQLCom & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strClassNo) & "',"
        strSQLCom = strSQLCom & Me.lCardType & ","
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strBankCode) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strBankName) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strOfficeAdress) & "',"
        strSQLCom = strSQLCom & "'" & G_objService.SB_FormatSQLString(Me.strContactPerson) & "',"
        strSQLCom = strSQLCom & Me.cBalanceFee & ","
        strSQLCom = strSQLCom & Me.lCardStatusType & ""
        strSQLCom = strSQLCom & ")"

        Return strSQLCom
    End Function

    ''' <summary>
    ''' Resets every field to its blank default and the status to oscNew. The constructor, a failed
    ''' LoadFromDB and a successful Delete all call it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscNew
        Me.strOilCardNo = ""
        Me.strOilCardNameC = ""
        Me.strRemberCode = ""
        Me.strOilCardNameE = ""
        Me.lValidFlag = 0
        Me.lDeleteFlag = 0
        Me.strNote = ""
        Me.lSubLevel = 0
        Me.strFatherNo = ""
        Me.strStandarCode = ""
        Me.strDepartmentNo = ""
        Me.strSectionNo = ""
        ' The date is reset to a fixed 1900-01-01 rather than Date.MinValue, so saving a cleared
        ' object writes that date.
        Me.dtMakingDate = CDate("1900-01-01")
        Me.strMakingPersonNo = ""
        Me.strClassNo = ""
        Me.lCardType = 0
        Me.strBankCode = ""
        Me.strBankName = ""
        Me.strOfficeAdress = ""
        Me.strContactPerson = ""
        Me.cBalanceFee = 0
        Me.lCardStatusType = 0
    End Sub

    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only oscNormal changes, to oscEdit. oscNew stays new so an unsaved object still inserts.
    ''' oscNoExist also stays, so SaveToDB later fails in its Case Else.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.oscNew
            Case CalvoBex.SysConst.SysObjStatusConstants.oscEdit
            Case CalvoBex.SysConst.SysObjStatusConstants.oscNormal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.oscEdit
            Case CalvoBex.SysConst.SysObjStatusConstants.oscNoExist
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when the select finds at least one row with this key. It has no handler of its
    ''' own, so an error here goes to SaveToDB's L1.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objRs As ADODB.Recordset
        objRs = G_objService.DB_ExecSelectSQL("Select OilCardNo From MTOilCard Where OilCardNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        CheckKeyExist = Not objRs.EOF
        objRs.Close()
    End Function
End Class
