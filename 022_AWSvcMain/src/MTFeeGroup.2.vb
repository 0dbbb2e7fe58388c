' Holds one row of the MTFeeGroup table in private fields exposed as properties, and tracks a
' status that decides what SaveToDB sends to the database. LoadFromDB fills the fields through the
' G_objService connection and marks the object Save. Property setters that change a value call
' ChangeObjStatus, which moves Save to ModifyAttr, so SaveToDB then issues an UPDATE instead of
' doing nothing. A New object is INSERTed, with a key generated if none is set. SetService must
' supply a connected server before any database method runs, and failures append their text to
' strErrorMsg, which callers read through ErrorMessage.
Imports CalvoBex.SysConst
Imports adodb
Public Class MTFeeGroup
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Resets every field through SetDefaultNew, so a fresh object starts in New status with
    ''' ValidFlag 1, DeleteFlag 0 and all three dates at 1900-01-01.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()

    End Sub
    ''' <summary>
    ''' Stores the server only when DB_IsConnect reports a live connection. On False the previously
    ''' stored G_objService is kept and the caller gets False.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Lifecycle status that SaveToDB switches on. It is set to Save by a load or a successful
    ''' save, and to New by ClearData, CopyFromDB and Delete.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The setter assigns without any transition rule. A caller can force New to make SaveToDB
    ''' insert, or Save to make it skip writing.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Failure paths append ErrorToString() here, and no method in this class empties it. Text from
    ''' earlier failures therefore stays in front of later messages, except where a message is
    ''' assigned outright, as in the duplicate-key check.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get

    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing only the key on a
    ''' saved object leaves status Save, so SaveToDB writes nothing. On a modified object, the
    ''' UPDATE then targets the new key.
    ''' </summary>
    Private strFeeGroupNo As String
    Public Property FeeGroupNo() As String
        Get
            Return strFeeGroupNo
        End Get

        Set(ByVal Value As String)
            strFeeGroupNo = Value
        End Set
    End Property


    ''' <summary>
    ''' Every setter below follows the same rule: store the value and call ChangeObjStatus only when
    ''' it differs. Assigning the current value again leaves the status untouched.
    ''' </summary>
    Private strFeeGroupNameC As String
    Public Property FeeGroupNameC() As String
        Get
            Return strFeeGroupNameC
        End Get

        Set(ByVal Value As String)
            If strFeeGroupNameC <> Value Then
                strFeeGroupNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strRemberCode As String
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get

        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strFeeGroupNameE As String
    Public Property FeeGroupNameE() As String
        Get
            Return strFeeGroupNameE
        End Get

        Set(ByVal Value As String)
            If strFeeGroupNameE <> Value Then
                strFeeGroupNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' ClearData defaults this to 1, while the other integer fields default to 0.
    ''' </summary>
    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get

        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lDeleteFlag As Integer
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get

        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strNote As String
    Public Property Note() As String
        Get
            Return strNote
        End Get

        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lSubLevel As Integer
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get

        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strFatherNo As String
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get

        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strStandarCode As String
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get

        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strDepartmentNo As String
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get

        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strSectionNo As String
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get

        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get

        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private dtMakingDate As Date
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get

        Set(ByVal Value As Date)
            ' Values with a year before 1900 are silently ignored. Assigning 1899-12-31, for
            ' example, keeps the old date and the old status. BeginDate and OverDate accept any
            ' date.
            If dtMakingDate <> Value Then
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property


    Private strClassNo As String
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get

        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lFeeGroupType As Integer
    Public Property FeeGroupType() As Integer
        Get
            Return lFeeGroupType
        End Get

        Set(ByVal Value As Integer)
            If lFeeGroupType <> Value Then
                lFeeGroupType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strCustomerNo As String
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get

        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strLinerNo As String
    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get

        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lCreditDebitType As Integer
    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get

        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lCurrencyType As Integer
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get

        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strDeliveryPortNo As String
    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get

        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private lFeeGroupObjType As Integer
    Public Property FeeGroupObjType() As Integer
        Get
            Return lFeeGroupObjType
        End Get

        Set(ByVal Value As Integer)
            If lFeeGroupObjType <> Value Then
                lFeeGroupObjType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private strFeeGroupScript As String
    Public Property FeeGroupScript() As String
        Get
            Return strFeeGroupScript
        End Get

        Set(ByVal Value As String)
            If strFeeGroupScript <> Value Then
                strFeeGroupScript = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Has no 1900 lower bound, unlike MakingDate, so an earlier date reaches the INSERT and UPDATE
    ''' text as given.
    ''' </summary>
    Private dtBeginDate As Date
    Public Property BeginDate() As Date
        Get
            Return dtBeginDate
        End Get

        Set(ByVal Value As Date)
            If dtBeginDate <> Value Then
                dtBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Private dtOverDate As Date
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get

        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Uses the current FeeGroupNo when no key is passed. On success the key is stored and the
    ''' status becomes Save. Any failure (no connection, no matching row, or a runtime error) ends
    ''' at L1, which wipes every field, including the key, and returns the object to New.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then
            strKey = strFeeGroupNo
        End If

        ' Returns early when there is no key at all. No error text is written and no data is
        ' cleared in this case.
        If strKey = "" Then Return False

        Dim bReturn As Boolean
        bReturn = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                strFeeGroupNo = strKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read, marking the fields as matching the stored row.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Save

        Return bReturn

' Reached both from On Error and from the explicit GoTo statements. ErrorToString() adds the text
' of the current runtime error, if any, after whatever message was already set.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new record. If the key equals the loaded key and
    ''' the status is Save, the method only flips the status to New without rereading. A modified
    ''' object with the same key is reloaded, which discards unsaved edits. The copied FeeGroupNo is
    ''' kept, so the caller must change it or set it to "" before SaveToDB, or the duplicate-key
    ''' check fails.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strFeeGroupNo
        If strKey = "" Then Return False
        ' Example: loaded with key A and status Save, CopyFromDB() or CopyFromDB("A") returns True
        ' and sets New with no database call.
        If strKey = strFeeGroupNo And lObjStatus = SysObjStatusConstants.SysObjStatus_Save Then
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            Return True
        Else
            If LoadFromDB(strKey) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on status. New checks the key, fills defaults and inserts. ModifyAttr updates by
    ''' FeeGroupNo. Save returns True with nothing written. Any other status is an error. A failed
    ''' save leaves the status unchanged, so the call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    If strFeeGroupNo.Length = 0 Then
                        ' Only an empty key triggers generation, using names the service returns
                        ' from MT_GetMaintainFieldName. The generated key stays in the field even
                        ' if a later step fails.
                        strFeeGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(12, 0), G_objService.MT_GetMaintainFieldName(12, 1), "", "001")
                    End If

                    ' Prevents inserting a second row under the same key. The message replaces
                    ' earlier text and the method returns without passing through L1, so no
                    ' runtime error text is appended.
                    If CheckKeyExist(strFeeGroupNo) Then
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False
                    End If

                    ' The ClassNo and DepartmentNo defaults come from service parameters and are
                    ' applied only on insert when the field is empty. Updates write whatever the
                    ' fields hold.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    CheckInitDep()

                    Dim strSQL As String
                    strSQL = Me.GetInsertSQL()
                    ' After a successful insert the status becomes Save, so a repeated call does
                    ' nothing until a setter changes a value.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Save
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatus_ModifyAttr
                    Dim strSQL As String
                    strSQL = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Save
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatus_Save
                    SaveToDB = True
                ' Covers SysObjStatus_Delete and any value forced through the ObjStatus setter.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Keeps the success path from falling into L1. The return value is the SaveToDB assignment
        ' made in the Select branch.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current FeeGroupNo when none is given. On success
    ''' ClearData empties this object even when the deleted key differs from the one it holds.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String
        strSQL = ""
        On Error GoTo L1

        ' Calls .Length directly, so strKey must not be Nothing. The default "" satisfies this.
        If strKey.Length = 0 Then
            strKey = strFeeGroupNo
        End If


        If strKey.Length = 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = strSQL & "Delete MTFeeGroup "
            strSQL = strSQL & "Where FeeGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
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

        ' Besides emptying the fields, this resets the status to New.
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with SELECT * and converts each column through the service helpers: SB_MyTrim
    ''' for text, SB_MyVal for integers and DB_MyDate for dates. When no row is found it returns
    ''' False with no message, and the fields are untouched at that point.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        Dim rsData As adodb.Recordset

        On Error GoTo L0

        rsData = G_objService.DB_ExecSelectSQL("Select * From MTFeeGroup Where FeeGroupNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        '  Colnames=[FeeGroupNo,FeeGroupNameC,RemberCode,FeeGroupNameE,ValidFlag,DeleteFlag,Note,SubLevel,FatherNo,StandarCode,DepartmentNo,SectionNo,MakingDate,BeginDate,OverDate,ClassNo,MakingPersonNo,FeeGroupType,CustomerNo,LinerNo,CreditDebitType,CurrencyType,DeliveryPortNo,FeeGroupObjType,FeeGroupScript,];
        'Binder=[String,String,String,String,Integer,Integer,String,Integer,String,String,String,String,Date,Date,Date,String,String,Integer,String,String,Integer,Integer,String,Integer,String,], 
        strFeeGroupNo = strKey
        ' Fields are written directly rather than through the properties. A load therefore never
        ' triggers ChangeObjStatus, and MakingDate bypasses the setter's 1900 check.
        strFeeGroupNameC = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        strFeeGroupNameE = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsData.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        lFeeGroupType = G_objService.SB_MyVal(rsData.Fields("FeeGroupType").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
        strLinerNo = G_objService.SB_MyTrim(rsData.Fields("LinerNo").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsData.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
        lFeeGroupObjType = G_objService.SB_MyVal(rsData.Fields("FeeGroupObjType").Value)
        strFeeGroupScript = G_objService.SB_MyTrim(rsData.Fields("FeeGroupScript").Value)
        dtBeginDate = G_objService.DB_MyDate(rsData.Fields("BeginDate").Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
        ' The recordset is closed on both the success and empty paths. The error path at L0 closes
        ' it only if it is still open.
        rsData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Rewrites every column except the key from the current fields. Strings are escaped with
    ''' SB_FormatSQLString and quoted, integers are written bare, and dates use yyyy-MM-dd HH:mm:ss.
    ''' For example, the default MakingDate becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTFeeGroup Set "
        strSQL &= "FeeGroupNameC='" & G_objService.SB_FormatSQLString(strFeeGroupNameC) & "',"
        strSQL &= "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL &= "FeeGroupNameE='" & G_objService.SB_FormatSQLString(strFeeGroupNameE) & "',"
        strSQL &= "ValidFlag=" & lValidFlag & ","
        strSQL &= "DeleteFlag=" & lDeleteFlag & ","
        strSQL &= "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "SubLevel=" & lSubLevel & ","
        strSQL &= "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL &= "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL &= "FeeGroupType=" & lFeeGroupType & ","
        strSQL &= "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL &= "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL &= "CreditDebitType=" & lCreditDebitType & ","
        strSQL &= "CurrencyType=" & lCurrencyType & ","
        strSQL &= "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL &= "FeeGroupObjType=" & lFeeGroupObjType & ","
        strSQL &= "FeeGroupScript='" & G_objService.SB_FormatSQLString(strFeeGroupScript) & "',"
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The WHERE clause uses the current strFeeGroupNo, so changing the key before saving
        ' retargets the update.
        strSQL = strSQL & " Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "'"
        Return strSQL
    End Function


    ''' <summary>
    ''' The column list and value list must stay in the same positional order. Their order differs
    ''' from GetUpdateSQL, because dates follow SectionNo here. A new column needs matching entries
    ''' here, in GetUpdateSQL, in LoadDataFromDB and in ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTFeeGroup ("
        strSQL = strSQL & "FeeGroupNo,"
        strSQL = strSQL & "FeeGroupNameC,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "FeeGroupNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "BeginDate,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "FeeGroupType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "FeeGroupObjType,"
        strSQL = strSQL & "FeeGroupScript"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNameE) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lFeeGroupType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lFeeGroupObjType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupScript) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function


    ''' <summary>
    ''' Restores defaults and New status but leaves strErrorMsg as it is. The date fields are set
    ''' from the string "1900-01-01", which is converted to Date at run time.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        strFeeGroupNo = ""
        strFeeGroupNameC = ""
        strRemberCode = ""
        strFeeGroupNameE = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        strClassNo = ""
        lFeeGroupType = 0
        strCustomerNo = ""
        strLinerNo = ""
        lCreditDebitType = 0
        lCurrencyType = 0
        strDeliveryPortNo = ""
        lFeeGroupObjType = 0
        strFeeGroupScript = ""
        dtBeginDate = "1900-01-01"
        dtOverDate = "1900-01-01"
    End Sub


    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Save moves to ModifyAttr. New stays New, so edits before the first save still lead to
    ''' an INSERT, and ModifyAttr and Delete stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New
            Case SysObjStatusConstants.SysObjStatus_ModifyAttr
            Case SysObjStatusConstants.SysObjStatus_Save
                lObjStatus = SysObjStatusConstants.SysObjStatus_ModifyAttr
            Case SysObjStatusConstants.SysObjStatus_Delete
        End Select
    End Sub


    ''' <summary>
    ''' Has no error handler of its own. It runs inside SaveToDB, so a failure here jumps to
    ''' SaveToDB's L1 handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTest As adodb.Recordset

        rsTest = G_objService.DB_ExecSelectSQL("Select FeeGroupNo From MTFeeGroup Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsTest.EOF Then
            rsTest.Close()
            Return False
        Else
            rsTest.Close()
            Return True
        End If
    End Function


    ''' <summary>
    ''' Fills the department from a service parameter only when it is empty. SaveToDB calls it just
    ''' before building the INSERT.
    ''' </summary>
    Private Sub CheckInitDep()
        If Len(strDepartmentNo) = 0 Then
            strDepartmentNo = G_objService.LG_GetParaStr(100)
        End If
    End Sub
End Class
