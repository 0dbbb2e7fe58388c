Option Strict Off
Option Explicit On
Imports ADODB
''' <summary>
''' Holds one row of the MTCustomDoc table in private fields and moves it between those fields and
''' the database through the service object stored by SetService. LoadFromDB reads a row by key
''' through LoadDataFromDB. SaveToDB chooses an Insert or an Update from lObjStatus and builds the
''' statement with GetInsertSQL or GetUpdateSQL. lObjStatus is the state everything shares: the
''' constructor and ClearData set it to objNew, a successful load or save sets it to objLoaded, and
''' a non-key property change on a loaded object moves it to objModified through ChangeObjStatus.
''' SetService must succeed before any database method is called, since they all go through
''' G_objService.
''' </summary>
Public Class MTCustomDoc
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB writes: objNew inserts, objModified updates, objLoaded writes nothing,
    ''' and any other value fails the save.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text read through ErrorMessage after a method returns False; the error labels append to it
    ''' rather than replace it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row; the Where clause of every load, update and delete uses it, and SaveToDB
    ''' fills it when it is empty on a new object.
    ''' </summary>
    Private strCustomDocNo As String
    Private strCustomDocNameC As String
    Private strCustomDocNameE As String
    Private strRemberCode As String
    ''' <summary>
    ''' Integer fields like this one go into the SQL unquoted, while string fields are escaped and
    ''' quoted.
    ''' </summary>
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strSectionNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' Both the Insert and the Update write this value in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strClassNo As String
    Private lCustomDocType As Integer

    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores objSvc in G_objService only when its connection is open; on False the previous
    ''' G_objService is kept. The load, save and delete methods all read G_objService, so it must
    ''' hold a connected service before they are called.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Setting this directly bypasses ChangeObjStatus, so a caller can force an insert, an update
    ''' or a no-op on the next SaveToDB.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters this one never calls ChangeObjStatus. Changing only the key of a
    ''' loaded object makes SaveToDB write nothing, and an update after another change uses the new
    ''' key in its Where clause.
    ''' </summary>
    Public Property CustomDocNo() As String
        Get
            Return strCustomDocNo
        End Get
        Set(ByVal Value As String)
            strCustomDocNo = Value
        End Set
    End Property
    ''' <summary>
    ''' Each setter below marks the object changed only when the new value differs: a loaded object
    ''' with CustomDocNameC "A" given "A" stays objLoaded, while "B" makes it objModified.
    ''' </summary>
    Public Property CustomDocNameC() As String
        Get
            Return strCustomDocNameC
        End Get
        Set(ByVal Value As String)
            If strCustomDocNameC <> Value Then
                strCustomDocNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomDocNameE() As String
        Get
            Return strCustomDocNameE
        End Get
        Set(ByVal Value As String)
            If strCustomDocNameE <> Value Then
                strCustomDocNameE = Value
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
    Public Property CustomDocType() As Integer
        Get
            Return lCustomDocType
        End Get
        Set(ByVal Value As Integer)
            If lCustomDocType <> Value Then
                lCustomDocType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With no argument the current CustomDocNo is used. On success the fields hold the row and the
    ''' status is objLoaded. On any failure, including a missing row, ClearData empties every field
    ''' and resets the status to objNew before False is returned.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo Label_Err
        If strKey = "" Then strKey = strCustomDocNo
        ' When both the argument and CustomDocNo are empty it returns False, with the fields,
        ' status and ErrorMessage untouched.
        If strKey = "" Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            If Me.LoadDataFromDB(strKey) = True Then
                strCustomDocNo = strKey
                LoadFromDB = True
            Else
                ' A missing row sends control to the error label with no message of its own, so
                ' ErrorMessage gains only the text of any run-time error.
                GoTo Label_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Err
        End If
        ' Set after the fields are filled, so later property changes move the object to
        ' objModified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
        Exit Function
Label_Err:
        ' Clearing here also wipes any fields LoadDataFromDB filled before an error partway
        ' through the row.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Prepares the object to be saved as a new row copied from an existing one. If the key equals
    ''' CustomDocNo and the object is already objLoaded, the fields in memory are reused without a
    ''' read; otherwise the row is loaded first. Either way the status becomes objNew while
    ''' CustomDocNo keeps the source key. SaveToDB will then find that key taken unless CustomDocNo
    ''' is changed or emptied first, and emptying it makes SaveToDB assign a fresh number.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strCustomDocNo
        If strKey = "" Then
            CopyFromDB = False
        ElseIf (strKey = strCustomDocNo) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
            CopyFromDB = True
        ElseIf Me.LoadFromDB(strKey) = True Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Returns True after a successful insert or update, leaving the status objLoaded, or when the
    ''' status is objLoaded and nothing needs writing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo Label_Save
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.objNew
                    ' Only an empty key is filled in; a key set by the caller is kept and checked
                    ' below. A new object with CustomDocNo "" gets its number from
                    ' SB_GetNextIndex, while one with "A01" goes straight to the existence check.
                    If strCustomDocNo.Length = 0 Then
                        strCustomDocNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MTCustomDoc, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.GHMonthDocNo, 1), "", "001")
                    End If
                    ' Refuses to insert over an existing row. It returns here without passing the
                    ' error label, so ErrorMessage holds only this text and the status stays
                    ' objNew.
                    If Me.CheckKeyExist(strCustomDocNo) = True Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' An empty ClassNo on a new row takes the value of LG_GetParaStr(106); updates
                    ' never apply this default.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    Dim strInsertSQL As String = Me.GetInsertSQL()
                    ' If the insert fails the status stays objNew, so the same object can be saved
                    ' again. Any number assigned above is kept in CustomDocNo.
                    If G_objService.DB_ExecUpdateSQL(strInsertSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Label_Save
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.objModified
                    Dim strUpdateSQL As String = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strUpdateSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Label_Save
                    End If
                ' Nothing changed since the last load or save, so no SQL runs.
                Case CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                    SaveToDB = True
                ' Covers objEditing and any other status, which this method does not save.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Label_Save
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Save
        End If
        Exit Function
' Explicit failures set their own text first; ErrorToString then adds the text of the current
' run-time error, if any.
Label_Save:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the argument key, or by CustomDocNo when none is given. On success ClearData
    ''' empties this object and the status is objNew, even when the deleted key belonged to a
    ''' different row.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strDelSql As String = ""
        On Error GoTo Label_Err
        If strKey.Length = 0 Then strKey = strCustomDocNo
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key passes through SB_FormatSQLString before it is placed inside quotes, as in
            ' every statement built here.
            strDelSql = strDelSql & "Delete MTCustomDoc Where CustomDocNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strDelSql, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Label_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Label_Err
        End If
        ' Runs only on a successful delete; the error path leaves the fields as they were.
        Call ClearData()
        Exit Function
Label_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills every field from the first row matching strKey and returns True. When no row matches,
    ''' the fields are left unchanged and it returns False. A run-time error partway through may
    ''' leave some fields set, and LoadFromDB then clears them. lObjStatus is never touched here.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo Label_Err
        Dim rsData As Recordset = G_objService.DB_ExecSelectSQL("Select * From MTCustomDoc Where CustomDocNo= '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rsData.EOF = True Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        strCustomDocNo = strKey
        strCustomDocNameC = G_objService.SB_MyTrim(rsData.Fields("CustomDocNameC").Value)
        strCustomDocNameE = G_objService.SB_MyTrim(rsData.Fields("CustomDocNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        ' Numeric columns pass through SB_MyVal and then CInt, which rounds a fractional value to
        ' the nearest integer.
        lValidFlag = CInt(G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value))
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        lSubLevel = CInt(G_objService.SB_MyVal(rsData.Fields("SubLevel").Value))
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        ' MakingDate is read through DB_MyDate rather than SB_MyTrim.
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        lCustomDocType = CInt(G_objService.SB_MyVal(rsData.Fields("CustomDocType").Value))

        rsData.Close()
        Exit Function
Label_Err:
        If Not rsData Is Nothing AndAlso (rsData.State And ObjectStateEnum.adStateOpen) <> 0 Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an Update that sets every non-key column from the fields, changed or not, and finds
    ''' the row by the current CustomDocNo. The key column itself is never rewritten.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String
        strUpdateSQL = "Update MTCustomDoc Set "
        strUpdateSQL = strUpdateSQL & "CustomDocNameC='" & G_objService.SB_FormatSQLString(strCustomDocNameC) & "',"
        strUpdateSQL = strUpdateSQL & "CustomDocNameE='" & G_objService.SB_FormatSQLString(strCustomDocNameE) & "',"
        strUpdateSQL = strUpdateSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strUpdateSQL = strUpdateSQL & "ValidFlag=" & lValidFlag & ","
        strUpdateSQL = strUpdateSQL & "DeleteFlag=" & lDeleteFlag & ","
        strUpdateSQL = strUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strUpdateSQL = strUpdateSQL & "SubLevel=" & lSubLevel & ","
        strUpdateSQL = strUpdateSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strUpdateSQL = strUpdateSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strUpdateSQL = strUpdateSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strUpdateSQL = strUpdateSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' The date is formatted directly rather than through SB_FormatSQLString. A time of 2:30 PM
        ' is written as 14:30:00 after the date part.
        strUpdateSQL = strUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL = strUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strUpdateSQL = strUpdateSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strUpdateSQL = strUpdateSQL & "CustomDocType=" & lCustomDocType & ""
        ' Built from strCustomDocNo at call time, so SaveToDB updates whatever key the object
        ' holds at that moment.
        strUpdateSQL = strUpdateSQL & " Where CustomDocNo='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "'"
        GetUpdateSQL = strUpdateSQL
    End Function

    ''' <summary>
    ''' Builds an Insert for all sixteen columns. The column list and the value list must stay in
    ''' the same order, because values are matched to columns by position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String
        strInsertSQL = "Insert Into MTCustomDoc ("
        strInsertSQL = strInsertSQL & "CustomDocNo,"
        strInsertSQL = strInsertSQL & "CustomDocNameC,"
        strInsertSQL = strInsertSQL & "CustomDocNameE,"
        strInsertSQL = strInsertSQL & "RemberCode,"
        strInsertSQL = strInsertSQL & "ValidFlag,"
        strInsertSQL = strInsertSQL & "DeleteFlag,"
        strInsertSQL = strInsertSQL & "Note,"
        strInsertSQL = strInsertSQL & "SubLevel,"
        strInsertSQL = strInsertSQL & "FatherNo,"
        strInsertSQL = strInsertSQL & "StandarCode,"
        strInsertSQL = strInsertSQL & "SectionNo,"
        strInsertSQL = strInsertSQL & "DepartmentNo,"
        strInsertSQL = strInsertSQL & "MakingDate,"
        strInsertSQL = strInsertSQL & "MakingPersonNo,"
        strInsertSQL = strInsertSQL & "ClassNo,"
        strInsertSQL = strInsertSQL & "CustomDocType"
        strInsertSQL = strInsertSQL & ") Values("
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNameC) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNameE) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strInsertSQL = strInsertSQL & lValidFlag & ","
        strInsertSQL = strInsertSQL & lDeleteFlag & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strInsertSQL = strInsertSQL & lSubLevel & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strInsertSQL = strInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        ' The last value has no trailing comma, matching CustomDocType as the last column.
        strInsertSQL = strInsertSQL & lCustomDocType & ""
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL
    End Function
    ''' <summary>
    ''' Resets every field and sets the status to objNew. It is public so a caller can start a fresh
    ''' record on the same object.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNew
        strCustomDocNo = ""
        strCustomDocNameC = ""
        strCustomDocNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        ' Reset to this fixed date, so a new row saved without setting MakingDate gets it.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strClassNo = ""
        lCustomDocType = 0
    End Sub
    ''' <summary>
    ''' Called from the constructor, so a new object starts objNew with empty strings and zero
    ''' integers, ready for SaveToDB to insert.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Called by every non-key setter after a real change. Only objLoaded moves, to objModified.
    ''' objNew stays new so SaveToDB still inserts, objModified stays as it is, and objEditing is
    ''' left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.objNew
                '空对象, 输入Key后产生新纪录, 不应该调用此语句!!!
                '组合录入对象, 子对象修改, 仍然=父对象NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.objModified
                '处于修改时的任何非KEY值的改变仍然保持OBJMODIFIED
            Case CalvoBex.SysConst.SysObjStatusConstants.objLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objModified
            Case CalvoBex.SysConst.SysObjStatusConstants.objEditing
        End Select
    End Sub
    ''' <summary>
    ''' Returns True when a row with key strNo exists; SaveToDB calls it before inserting. Run-time
    ''' errors are not caught here and reach SaveToDB's error label.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsData As Recordset = G_objService.DB_ExecSelectSQL("Select CustomDocNo From MTCustomDoc Where CustomDocNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsData.EOF = True Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsData.Close()
    End Function
End Class
