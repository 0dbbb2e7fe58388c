' Holds one row of the B2CMTPromoteGrp table in memory and keeps it in step with the database
' through the G_objService connection. A status field tracks whether the object is new, unchanged
' since loading, or edited. Property setters move a loaded object to the edited state. SaveToDB
' uses that state to pick between inserting, updating or doing nothing. LoadFromDB, CopyFromDB and
' Delete fill or reset the fields and set the status that the next save will act on. A connected
' service must be set through SetService before any database call.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports AWWMSMain
Imports AWSvcMain
Imports AWSysPrevlige
Imports AWSysScript

''' <summary>
''' Each public property maps one-to-one to a column of B2CMTPromoteGrp, and PromoteGrpNo is the key
''' used in every Where clause.
''' </summary>
Public Class B2CMTPromoteGrp
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEWCREATED leads to an insert, FIELDCHANGED to an update, and LOADEDFROMDB
    ''' to no database work at all.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Specific failures overwrite this message, and error handlers append ErrorToString() to it;
    ''' nothing in this class clears it.
    ''' </summary>
    Private strErrorMsg As String

    Private strPromoteGrpNo As String
    Private strPromoteGrpNameC As String
    Private strPromoteGrpNameE As String
    ''' <summary>
    ''' ClearData resets this to 1, so a new record is saved with ValidFlag=1 unless the caller
    ''' changes it.
    ''' </summary>
    Private lValidFlag As Integer
    Private strRemberCode As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lDeleteFlag As Integer
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strNote As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    ''' <summary>
    ''' ClearData resets this to -1, so an unset value is saved as -1 rather than 0.
    ''' </summary>
    Private lPromoteByType As Integer
    Private cFeeAmount As Decimal
    Private lQtyAmount As Integer

    ''' <summary>
    ''' Starts as a blank NEWCREATED record, so the first SaveToDB on a fresh object inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Takes the service only when its database is connected; on False, any earlier G_objService
    ''' stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' Writing this directly bypasses ChangeObjStatus. For example, setting FIELDCHANGED on a new
    ''' object makes the next SaveToDB run an Update instead of an Insert.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get

            ObjStatus = lObjStatus

        End Get
        Set(ByVal Value As SysObjStatusConstants)

            If lObjStatus = Value Then
                Exit Property
            End If
            lObjStatus = Value

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get

            ErrorMessage = strErrorMsg

        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus. On a loaded object, a new
    ''' value here does not trigger a save by itself, but it does become the Where key of the next
    ''' update.
    ''' </summary>
    Public Property PromoteGrpNo() As String
        Get
            PromoteGrpNo = strPromoteGrpNo
        End Get
        Set(ByVal Value As String)
            strPromoteGrpNo = Value

        End Set
    End Property
    Public Property PromoteGrpNameC() As String
        Get
            PromoteGrpNameC = strPromoteGrpNameC
        End Get
        Set(ByVal Value As String)

            ' Assigning an equal value returns early, so a loaded object stays LOADEDFROMDB and
            ' SaveToDB skips the database.
            If strPromoteGrpNameC = Value Then Exit Property
            strPromoteGrpNameC = Value

            ' Marks a loaded object as edited, so the next SaveToDB issues an Update.
            ChangeObjStatus()

        End Set
    End Property
    Public Property PromoteGrpNameE() As String
        Get
            PromoteGrpNameE = strPromoteGrpNameE
        End Get
        Set(ByVal Value As String)

            If strPromoteGrpNameE = Value Then Exit Property
            strPromoteGrpNameE = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)

            If strRemberCode = Value Then Exit Property
            strRemberCode = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)

            If strFatherNo = Value Then Exit Property
            strFatherNo = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)

            If strNote = Value Then Exit Property
            strNote = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)

            If strClassNo = Value Then Exit Property
            strClassNo = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)

            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)

            If strSectionNo = Value Then Exit Property
            strSectionNo = Value

            ChangeObjStatus()

        End Set
    End Property
    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate = Value Then Exit Property
            dtValidFromDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate = Value Then Exit Property
            dtValidToDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PromoteByType() As Integer
        Get
            PromoteByType = lPromoteByType
        End Get
        Set(ByVal Value As Integer)
            If lPromoteByType = Value Then Exit Property
            lPromoteByType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount = Value Then Exit Property
            cFeeAmount = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property QtyAmount() As Integer
        Get
            QtyAmount = lQtyAmount
        End Get
        Set(ByVal Value As Integer)
            If lQtyAmount = Value Then Exit Property
            lQtyAmount = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Returns True only when a row with the key exists and all columns were read. Any failure
    ''' resets the whole object through ClearData.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        ' With no argument, this reloads the record for the current key. If both the argument and
        ' the current key are empty, it returns False without touching the object.
        If strKey = "" Then strKey = strPromoteGrpNo

        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        Else
            LoadFromDB = False
        End If

        ' Example: LoadFromDB("G01") with no matching row makes LoadDataFromDB return False, and
        ' the jump to L1 clears every field, including unsaved edits.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                strPromoteGrpNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after a successful read, so the later setters can move the object to
        ' FIELDCHANGED.
        lObjStatus = SysObjStatusConstants.STATUS_LOADEDFROMDB

        Exit Function
L1:
        ' ClearData also sets the status to NEWCREATED and empties the key. After a failed load, a
        ' SaveToDB would insert a new record with a generated key.
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()

        LoadFromDB = False

    End Function
    ''' <summary>
    ''' Loads a record as a template for a new one: fields are filled from the database but the
    ''' status is NEWCREATED, so SaveToDB inserts. The key is kept, so the caller must give
    ''' PromoteGrpNo a new value, or "" to auto-generate one; otherwise the insert fails the
    ''' duplicate-key check.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strPromoteGrpNo
        If strKey = "" Then
            CopyFromDB = False
            Exit Function
        End If
        ' When the object already holds this record unchanged, only the status is flipped and no
        ' database read happens.
        If strKey = strPromoteGrpNo And lObjStatus = SysObjStatusConstants.STATUS_LOADEDFROMDB Then
            lObjStatus = SysObjStatusConstants.STATUS_NEWCREATED
            CopyFromDB = True
            Exit Function
        End If
        ' A failed load leaves the object cleared by LoadFromDB's error path.
        If LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.STATUS_NEWCREATED
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to lObjStatus. After a successful insert or update the status
    ''' becomes LOADEDFROMDB, so calling it again does nothing until a field changes.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.STATUS_NEWCREATED
                    ' An empty key is filled from SB_GetNextIndex, using the two field names the
                    ' service gives for MAINTAIN_B2CPROMOTEGRP. The generated key stays in
                    ' PromoteGrpNo even if the insert later fails.
                    If strPromoteGrpNo.Length = 0 Then strPromoteGrpNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MAINTAIN_B2CPROMOTEGRP, 0), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MAINTAIN_B2CPROMOTEGRP, 1), "", "001")
                    ' Stops with an error instead of letting the Insert hit an existing row, for
                    ' example after CopyFromDB without a key change.
                    If CheckKeyExist(strPromoteGrpNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' An empty ClassNo is filled from service parameter 106 before the Insert is
                    ' built, so the saved row and the object both carry that value.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.STATUS_LOADEDFROMDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Only a loaded-then-edited object reaches here. The Update writes every column,
                ' not only the edited ones.
                Case SysObjStatusConstants.STATUS_FIELDCHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.STATUS_LOADEDFROMDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded record counts as saved, with no SQL sent.
                Case SysObjStatusConstants.STATUS_LOADEDFROMDB
                    SaveToDB = True
                ' Any other status, such as STATUS_DELETED, is reported as an object-state error
                ' and returns False.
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

        ' Also reached when CheckKeyExist or SB_GetNextIndex raises an error, because On Error
        ' covers the calls made from this method.
        strErrorMsg = strErrorMsg & ErrorToString()

        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by the given key, or by the current key if none is given. After a successful delete
    ''' this object is always cleared, even when the deleted key was not the one it held.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If strKey = "" Then strKey = strPromoteGrpNo

        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then
            ' The key goes through SB_FormatSQLString before it is placed inside the quoted
            ' literal, as in every statement built here.
            strSQL = "Delete From B2CMTPromoteGrp Where PromoteGrpNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets NEWCREATED again, so the deleted-state constant is never
                ' used. The object ends up as a blank new record.
                lObjStatus = SysObjStatusConstants.STATUS_NEWCREATED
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
        ' Reached only after a successful delete; the error path leaves the fields as they were.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills every field from the first row matching the key. It does not touch lObjStatus, which
    ''' LoadFromDB sets afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim mrsTemp As Recordset
        mrsTemp = G_objService.DB_ExecSelectSQL("Select * From B2CMTPromoteGrp Where PromoteGrpNo ='" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' No matching row: the recordset is closed, False is returned, and the fields are left as
        ' they were.
        If mrsTemp.EOF Then
            LoadDataFromDB = False
            mrsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column passes through the service's helpers (SB_MyTrim for text, SB_MyVal for
        ' numbers, DB_MyDate for dates) before it is stored.
        strPromoteGrpNo = strKey
        strPromoteGrpNameC = G_objService.SB_MyTrim(mrsTemp.Fields("PromoteGrpNameC").Value)
        strPromoteGrpNameE = G_objService.SB_MyTrim(mrsTemp.Fields("PromoteGrpNameE").Value)
        lValidFlag = G_objService.SB_MyVal(mrsTemp.Fields("ValidFlag").Value)
        strRemberCode = G_objService.SB_MyTrim(mrsTemp.Fields("RemberCode").Value)
        dtMakingDate = G_objService.DB_MyDate(mrsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(mrsTemp.Fields("MakingPersonNo").Value)
        lDeleteFlag = G_objService.SB_MyVal(mrsTemp.Fields("DeleteFlag").Value)
        lSubLevel = G_objService.SB_MyVal(mrsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(mrsTemp.Fields("FatherNo").Value)
        strNote = G_objService.SB_MyTrim(mrsTemp.Fields("Note").Value)
        strClassNo = G_objService.SB_MyTrim(mrsTemp.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(mrsTemp.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(mrsTemp.Fields("SectionNo").Value)
        dtValidFromDate = G_objService.DB_MyDate(mrsTemp.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(mrsTemp.Fields("ValidToDate").Value)
        lPromoteByType = G_objService.SB_MyVal(mrsTemp.Fields("PromoteByType").Value)
        cFeeAmount = G_objService.SB_MyVal(mrsTemp.Fields("FeeAmount").Value)
        lQtyAmount = G_objService.SB_MyVal(mrsTemp.Fields("QtyAmount").Value)
        mrsTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds a single Update of all columns except the key. Text values go through
    ''' SB_FormatSQLString in quotes, numbers are added unquoted through CStr, and dates are
    ''' formatted text in quotes.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update B2CMTPromoteGrp Set "
        strSQL = strSQL & "PromoteGrpNameC='" & G_objService.SB_FormatSQLString(strPromoteGrpNameC) & "',"
        strSQL = strSQL & "PromoteGrpNameE='" & G_objService.SB_FormatSQLString(strPromoteGrpNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & CStr((lValidFlag)) & ","
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Example: a MakingDate of 2:05:09 PM on the first day of a month is written as '...-01
        ' 14:05:09', with a 24-hour time and the full date first.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DeleteFlag=" & CStr((lDeleteFlag)) & ","
        strSQL = strSQL & "SubLevel=" & CStr((lSubLevel)) & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PromoteByType=" & CStr((lPromoteByType)) & ","
        strSQL = strSQL & "FeeAmount=" & CStr((cFeeAmount)) & ","
        ' Last Set item, so no trailing comma. Example ending: ",FeeAmount=12.5,QtyAmount=3 Where
        ' PromoteGrpNo='G01'".
        strSQL = strSQL & "QtyAmount=" & CStr((lQtyAmount)) & ""
        strSQL = strSQL & " Where "
        ' Uses the current PromoteGrpNo, so the row updated is the one whose key the object holds
        ' at save time.
        strSQL = strSQL & "PromoteGrpNo='" & G_objService.SB_FormatSQLString(strPromoteGrpNo) & "'"
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order: 19 columns, starting with
    ''' PromoteGrpNo and ending with QtyAmount. Adding a column means adding it to both lists at the
    ''' same position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into B2CMTPromoteGrp ("
        strSQL = strSQL & "PromoteGrpNo,"
        strSQL = strSQL & "PromoteGrpNameC,"
        strSQL = strSQL & "PromoteGrpNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "PromoteByType,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "QtyAmount"
        ' Values follow in column order, with the same quoting rules as GetUpdateSQL.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromoteGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromoteGrpNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromoteGrpNameE) & "',"
        strSQL = strSQL & CStr((lValidFlag)) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & CStr((lDeleteFlag)) & ","
        strSQL = strSQL & CStr((lSubLevel)) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr((lPromoteByType)) & ","
        strSQL = strSQL & CStr((cFeeAmount)) & ","
        strSQL = strSQL & CStr((lQtyAmount)) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its default and marks the object NEWCREATED. It is used by the
    ''' constructor, by failed loads and by successful deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.STATUS_NEWCREATED
        strPromoteGrpNo = ""
        strPromoteGrpNameC = ""
        strPromoteGrpNameE = ""
        lValidFlag = 1
        strRemberCode = ""
        ' Option Strict Off lets this string convert to a Date. 1900-01-01 is the default for all
        ' three date fields, and it is saved as is when the caller leaves them unset.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lDeleteFlag = 0
        lSubLevel = 0
        strFatherNo = ""
        strNote = ""
        strClassNo = ""
        strDepartmentNo = ""
        strSectionNo = ""
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        ' A new record's PromoteByType starts at -1, not at 0 like the other numeric fields.
        lPromoteByType = -1
        cFeeAmount = 0
        lQtyAmount = 0
    End Sub
    Private Sub SetDefaultNew()

        ClearData()

    End Sub
    ''' <summary>
    ''' Only a LOADEDFROMDB object moves to FIELDCHANGED. A new object stays NEWCREATED, so its
    ''' edits go into the Insert, and the other states are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.STATUS_NEWCREATED
                ' Do Nothing
            Case SysObjStatusConstants.STATUS_FIELDCHANGED
                ' Do Nothing
            Case SysObjStatusConstants.STATUS_LOADEDFROMDB
                lObjStatus = SysObjStatusConstants.STATUS_FIELDCHANGED
            Case SysObjStatusConstants.STATUS_DELETED
                ' Do Nothing
        End Select
    End Sub
    ''' <summary>
    ''' True when any row already has this PromoteGrpNo. The recordset is closed on both branches,
    ''' and query errors propagate to SaveToDB's handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim mrsTemp As Recordset
        mrsTemp = G_objService.DB_ExecSelectSQL("Select PromoteGrpNo From B2CMTPromoteGrp Where PromoteGrpNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If mrsTemp.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        mrsTemp.Close()
    End Function

End Class
