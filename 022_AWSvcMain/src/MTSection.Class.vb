' Holds one row of the MTSection table in memory and moves it to and from the database through the
' shared G_objService. Property setters mark the object changed, and SaveToDB reads that status to
' choose between an INSERT, an UPDATE or nothing. LoadFromDB, CopyFromDB and Delete all read the
' row by SectionNo first, and a successful load marks the object as matching the database.
' SetService has to supply a connected server before any of these database methods can run.
' Failures return False and add text to ErrorMessage rather than raising.
Option Strict Off
Option Explicit On


Public Class MTSection
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NewDefault means insert, Modified means update, Synchronize means nothing
    ''' to write, and any other value is rejected as an error.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only the failure paths write this, and most of them append to it instead of replacing it, so
    ''' text from earlier failures stays until some path assigns it fresh.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' The fields below map one to one to MTSection columns of the same names. SectionNo is the key
    ''' used in every WHERE clause.
    ''' </summary>
    Dim strSectionNo As String
    Dim strSectionNameC As String
    Dim strSectionNameE As String
    Dim strRemberCode As String
    Dim lValidFlag As Integer
    Dim lDeleteFlag As Integer
    Dim strNote As String
    Dim strDepartmentNo As String
    Dim lSubLevel As Integer
    Dim strStandarCode As String
    Dim strFatherNo As String
    Dim strClassNo As String
    Dim strMakingPersonNo As String
    Dim dtMakingDate As Date
    Dim lInnerType As Integer

    ''' <summary>
    ''' ClearData runs through SetDefaultNew, so a new instance starts as NewDefault with empty
    ''' strings, zero numbers and the date 1900-01-01.
    ''' </summary>
    Public Sub New()
        Call Me.SetDefaultNew()

    End Sub
    ''' <summary>
    ''' The server is kept only if DB_IsConnect reports a live connection. On False, whatever
    ''' G_objService held before stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If


    End Function
    ''' <summary>
    ''' Callers can force the status here without touching the data. For example, setting Modified
    ''' makes the next SaveToDB run an UPDATE even when no field changed.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is stored as given. Assigning 0 also wipes every field through
            ' SetDefaultNew.
            If lObjStatus <> value Then
                lObjStatus = value
                If lObjStatus = 0 Then
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Every setter here and below acts only when the value differs, so assigning the current value
    ''' leaves a Synchronize object unchanged. A real change goes through ChangeObjStatus, which
    ''' moves Synchronize to Modified.
    ''' </summary>
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNameC() As String
        Get
            Return strSectionNameC
        End Get
        Set(ByVal Value As String)
            If strSectionNameC <> Value Then
                strSectionNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNameE() As String
        Get
            Return strSectionNameE
        End Get
        Set(ByVal Value As String)
            If strSectionNameE <> Value Then
                strSectionNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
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
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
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
    Public Property InnerType() As Integer
        Get
            Return lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType <> Value Then
                lInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With no key, the SectionNo already held is used, and a blank key fails without touching the
    ''' database. Any failure clears every field through ClearData, so a failed load never leaves a
    ''' half-filled object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then
            strKey = strSectionNo
        End If
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If Me.LoadDataFromDB(strKey) Then
                ' LoadDataFromDB fills every column except the key, so the key is stored here. It
                ' is kept exactly as passed, in the same case.
                strSectionNo = strKey
                LoadFromDB = True

            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This is reached only on success, because every failure branch jumps to L1 first.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Synchronize
        Exit Function
L1:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' CopyFromDB loads a row but marks it NewDefault, so the next SaveToDB runs an INSERT with
    ''' whatever SectionNo holds at that time. A duplicate therefore needs a new number assigned
    ''' first, and that assignment does not change the NewDefault status.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then
            strKey = strSectionNo
        End If
        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strSectionNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Synchronize Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewDefault
            CopyFromDB = True
        ElseIf Me.LoadFromDB(strKey) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewDefault
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Needs a connected G_objService and a status of NewDefault, Modified or Synchronize. A failed
    ''' statement leaves the status as it was, so the same save can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSql As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NewDefault
                    strSql = Me.GetInsertSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSql, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    ' The status becomes Synchronize only when the statement succeeded.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Synchronize
                    SaveToDB = True

                Case CalvoBex.SysConst.SysObjStatusConstants.Modified
                    strSql = Me.GetUpdateSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSql, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Synchronize
                    SaveToDB = True

                ' Nothing differs from the database, so success is reported without sending any
                ' SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.Synchronize

                    SaveToDB = True

                ' This branch catches every other status, including LinkToDB, which
                ' ChangeObjStatus never moves away from.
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
        SaveToDB = False
        Exit Function


    End Function

    ''' <summary>
    ''' The row is loaded before the DELETE runs, so a missing key fails with a load-error message.
    ''' That assignment replaces any text LoadFromDB added, and the fields are already cleared.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim strSql As String
        If strKey = "" Then
            strKey = strSectionNo
        End If
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            If Me.LoadFromDB(strKey) Then
                ' The key goes through SB_FormatSQLString, the same way as in LoadDataFromDB and
                ' GetUpdateSQL, so all three build the same quoted value.
                strSql = "Delete MTSection Where SectionNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
                If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    ' ClearData at the end also sets NewDefault. After a successful delete the
                    ' object is blank and ready to be filled as a new row.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewDefault
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If

            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function

    End Function

    ''' <summary>
    ''' Returns False with no message when no row matches, so LoadFromDB's caller sees only the
    ''' error text from ErrorToString in that case. The recordset is closed on every exit path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim objRs As ADODB.Recordset
        Dim strSql As String

        strSql = "Select * From MTSection Where SectionNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"


        objRs = G_objService.DB_ExecSelectSQL(strSql, False)
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If


        ' SB_MyTrim, SB_MyVal and DB_MyDate take each raw field value before it is stored. Their
        ' output is what the fields hold after a load.
        strSectionNameC = G_objService.SB_MyTrim(objRs.Fields("SectionNameC").Value)
        strSectionNameE = G_objService.SB_MyTrim(objRs.Fields("SectionNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(objRs.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRs.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(objRs.Fields("Note").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        lSubLevel = G_objService.SB_MyVal(objRs.Fields("SubLevel").Value)
        strStandarCode = G_objService.SB_MyTrim(objRs.Fields("StandarCode").Value)
        strFatherNo = G_objService.SB_MyTrim(objRs.Fields("FatherNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRs.Fields("ClassNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        lInnerType = G_objService.SB_MyVal(objRs.Fields("InnerType").Value)
        objRs.Close()


        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it was created and is still open, because the error may
        ' have come from the select call itself or after an earlier Close.
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        Exit Function

    End Function
    ''' <summary>
    ''' The WHERE clause uses the current strSectionNo, so changing SectionNo after a load retargets
    ''' the update. For example, load S01, set SectionNo to S02 and save: the statement ends Where
    ''' SectionNo='S02'. It does not rename S01.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update MTSection Set "
        strSql = strSql & "SectionNameC='" & G_objService.SB_FormatSQLString(strSectionNameC) & "',"
        strSql = strSql & "SectionNameE='" & G_objService.SB_FormatSQLString(strSectionNameE) & "',"
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Integer columns are written without quotes, and string columns are quoted after
        ' SB_FormatSQLString.
        strSql = strSql & "ValidFlag=" & lValidFlag & ","
        strSql = strSql & "DeleteFlag=" & lDeleteFlag & ","
        strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "SubLevel=" & lSubLevel & ","
        strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as text in year-month-day form with 24-hour time. The cleared default
        ' therefore goes out as '1900-01-01 00:00:00'.
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "InnerType=" & lInnerType & ""

        strSql = strSql & " Where SectionNo='" & G_objService.SB_FormatSQLString(Me.strSectionNo) & "'"
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. Adding a column means adding
    ''' it to both lists here, to GetUpdateSQL, to LoadDataFromDB and to ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSql As String

        strSql = "Insert Into MTSection ("
        strSql = strSql & "SectionNo,"
        strSql = strSql & "SectionNameC,"
        strSql = strSql & "SectionNameE,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "DeleteFlag,"
        strSql = strSql & "Note,"
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "SubLevel,"
        strSql = strSql & "StandarCode,"
        strSql = strSql & "FatherNo,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "InnerType"
        strSql = strSql & ") Values("
        ' Only the insert upper-cases the key. A new section held as ab01 is stored as AB01, while
        ' the object still holds ab01 and later loads, updates and deletes send ab01 unchanged.
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(UCase(strSectionNo)) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNameE) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "" & lValidFlag & ","
        strSql = strSql & "" & lDeleteFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "" & lSubLevel & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "" & lInnerType & ""
        strSql = strSql & ")"


        GetInsertSQL = strSql

    End Function

    ''' <summary>
    ''' Resets the status along with every field. This is why a failed LoadFromDB or a completed
    ''' Delete leaves an object that SaveToDB would insert rather than update.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewDefault
        strSectionNo = ""
        strSectionNameC = ""
        strSectionNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        strDepartmentNo = ""
        lSubLevel = 0
        strStandarCode = ""
        strFatherNo = ""
        strClassNo = ""
        strMakingPersonNo = ""
        ' The date is reset to 1900-01-01 rather than left at Date's own default. The insert
        ' writes this value when MakingDate was never set.
        dtMakingDate = CDate("1900-01-01")
        lInnerType = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Synchronize moves, to Modified. NewDefault stays, so an object that was never saved
    ''' still gets an INSERT after edits. Modified and LinkToDB are also left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NewDefault
            Case CalvoBex.SysConst.SysObjStatusConstants.Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.Synchronize
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.LinkToDB
        End Select

    End Sub


End Class
