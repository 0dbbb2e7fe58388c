' Holds one record of a maintenance table in memory, where the table and its key and name columns
' are chosen by MaintainType through G_objService.MT_GetMaintainFieldName. Property setters record
' edits by moving the object's status from Old to Changed. LoadFromDB fills the fields from one
' row and marks the object Old, and SaveToDB picks an INSERT, an UPDATE or no write from that
' status. SetService must supply a connected service, and MaintainType must be set before any
' load, save or numbering call, because every SQL statement and column lookup depends on both.
' Failures are reported through a False return, with the text left in ErrorMessage.
Option Strict Off
Option Explicit On
Imports ADODB

Partial Public Class MTMaintain
    Inherits CalvoBex.SysBaseCargo  'MTMaintain
	
    Public Sub New()
        MyBase.New()

        ' ClearData resets every field to its default, so a fresh object saves as an insert; the
        ' status is then set to IsNew explicitly.
        ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusIsNew
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live database connection and returns True.
    ''' Otherwise the function ends without assigning a result, so it returns False and any service
    ''' already held stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Only assigns the value; unlike the data properties it does not go through
            ' ChangeObjStatus, so a caller can force any status, including Deleted.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property MaintainType() As CalvoBex.SysConst.MaintainTypeConstants
        Get
            MaintainType = lMTType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.MaintainTypeConstants)
            lMTType = Value
        End Set
    End Property

    Public Property MainNo() As String
        Get
            ' The stored value is already upper-cased by the setter and by LoadFromDB's trim, so
            ' this UCase only matters for values written directly to strMainNo, such as those from
            ' SetNewDefaultNo or the key generator.
            MainNo = UCase(strMainNo)
        End Get
        Set(ByVal Value As String)
            ' The raw value is compared with the stored upper-case value. Setting "abc" when "ABC"
            ' is stored therefore still counts as an edit and calls ChangeObjStatus.
            If strMainNo <> Value Then
                strMainNo = UCase(Value)
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubNo() As String
        Get
            SubNo = UCase(strSubNo)
        End Get
        Set(ByVal Value As String)
            ' Same upper-casing and comparison rule as MainNo.
            If strSubNo <> Value Then
                strSubNo = UCase(Value)
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainName() As String
        Get
            MainName = strMainName
        End Get
        Set(ByVal Value As String)
            ' From here on, each setter stores the value unchanged. It calls ChangeObjStatus only
            ' when the value differs, so assigning the current value never marks the object as
            ' changed.
            If strMainName <> Value Then
                strMainName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubName() As String
        Get
            SubName = strSubName
        End Get
        Set(ByVal Value As String)
            If strSubName <> Value Then
                strSubName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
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
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property AttachIndex() As Integer
        Get
            AttachIndex = lAttachIndex
        End Get
        Set(ByVal Value As Integer)
            ' The meaning of this number depends on MaintainType. For departments it is read and
            ' written as EqualToCount, and for pack documents as DocumentType. SetNewDefaultNo
            ' also uses it to pick the number range.
            If lAttachIndex <> Value Then
                lAttachIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Note = strNote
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
            SubLevel = lSubLevel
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
            FatherNo = strFatherNo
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
            StandarCode = strStandardCode
        End Get
        Set(ByVal Value As String)
            If strStandardCode <> Value Then
                strStandardCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
	
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Dates before 1900 are ignored without any error, so the field keeps its earlier
                ' value. ClearData's default of 1900-01-01 passes this check.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Falls back to the current MainNo when no key is given. If both are empty, it returns False
    ''' without touching the fields, the status or the error message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo ErrorHandler

        If strKey = "" Then
            strKey = strMainNo
        End If

        If strKey = "" Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes directly to the backing fields and does not use the setters,
            ' so reading a row does not mark the object as changed.
            LoadFromDB = LoadDataFromDB(strKey)
            If LoadFromDB Then
                strMainNo = strKey
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' The status is set only after a successful read, so an immediate SaveToDB does not write
        ' anything.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusOld
        Exit Function
ErrorHandler: 
        ' On any failure, including a missing row, every field is reset and the status goes back
        ' to IsNew. Any message already set, such as "not found", is kept, and the runtime error
        ' text is appended to it.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSql As String
        Dim blnOK As Boolean

        strSql = ""
        strErrorMsg = ""

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect Then
            ' The status decides the write. IsNew builds an INSERT, Changed builds an UPDATE, Old
            ' writes nothing but still returns True, and any other status, such as Deleted, is
            ' treated as an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusIsNew
                    If strMainNo.Length = 0 Then
                        ' An empty key is generated from the table and key column through
                        ' SB_GetNextIndex. This happens before the duplicate check, so a generated
                        ' key is checked like a typed one. It stays in MainNo even if the save
                        ' later fails.
                        strMainNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(lMTType, 0), G_objService.MT_GetMaintainFieldName(lMTType, 1), "", "001")
                    End If
                    If strClassNo.Length = 0 Then
                        ' An empty ClassNo is filled from a system parameter read through
                        ' LG_GetParaStr before the INSERT is built, so the row never goes out with
                        ' an empty class when that parameter is set.
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    ' Any exception from this query reaches this function's ErrorHandler, because
                    ' On Error here also catches errors raised inside the methods it calls.
                    If CheckKeyExist(strMainNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    strSql = GetInsertSQL()
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSql = GetUpdateSQL()
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusOld
                    blnOK = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        If strSql <> "" Then
            ' The status moves to Old only after the statement runs successfully. A failed save
            ' keeps IsNew or Changed, so the caller can retry.
            If Not G_objService.DB_ExecUpdateSQL(strSql, False) Then strErrorMsg = "保存数据错误!" : GoTo ErrorHandler
            blnOK = True
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusOld
        End If

        SaveToDB = blnOK
        Exit Function
ErrorHandler: 
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo ErrorHandler

        Dim rstRecord As Recordset
        Dim strSql As String

        ' Single quotes in the key are doubled, so a key such as O'K becomes 'O''K' inside the
        ' WHERE clause.
        strSql = "Select * From " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & " Where " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & "= '" & Replace(strKey, "'", "''") & "'"
        rstRecord = G_objService.DB_ExecSelectSQL(strSql, False)

        ' EOF on the first read means no row matched. The message names the maintenance type,
        ' converted by DB_ConstConvert, together with the key, and LoadFromDB then clears the
        ' object.
        If rstRecord.EOF Then
            LoadDataFromDB = False
            strErrorMsg = "在数据维护" & G_objService.DB_ConstConvert(False, 6, lMTType) & strKey & "不存在!"
            rstRecord.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Column indexes 1 to 4 from MT_GetMaintainFieldName give the key, sub number, name and
        ' sub name columns for this MaintainType. Every other column is read by a fixed name, so
        ' all maintenance tables must share those names.
        strMainNo = G_objService.SB_MyTrim(rstRecord.Fields(G_objService.MT_GetMaintainFieldName(lMTType, 1)).Value)

        strSubNo = G_objService.SB_MyTrim(rstRecord.Fields(G_objService.MT_GetMaintainFieldName(lMTType, 2)).Value)

        strMainName = G_objService.SB_MyTrim(rstRecord.Fields(G_objService.MT_GetMaintainFieldName(lMTType, 3)).Value)

        strSubName = G_objService.SB_MyTrim(rstRecord.Fields(G_objService.MT_GetMaintainFieldName(lMTType, 4)).Value)

        ' Employee records skip Note. GetUpdateSQL skips it for the same type.
        If lMTType <> CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeEmployee Then
            strNote = G_objService.SB_MyTrim(rstRecord.Fields("Note").Value)
        End If


        ' SB_MyVal and SB_MyTrim wrap the raw field values before CInt and assignment. DB_MyDate
        ' does the same for MakingDate.
        lSubLevel = CInt(G_objService.SB_MyVal(rstRecord.Fields("SubLevel").Value))
        strFatherNo = G_objService.SB_MyTrim(rstRecord.Fields("FatherNo").Value)

        lValidFlag = CInt(G_objService.SB_MyVal(rstRecord.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rstRecord.Fields("DeleteFlag").Value))
        strStandardCode = G_objService.SB_MyTrim(rstRecord.Fields("StandarCode").Value)

        strSectionNo = G_objService.SB_MyTrim(rstRecord.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rstRecord.Fields("DepartmentNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rstRecord.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rstRecord.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rstRecord.Fields("ClassNo").Value)
        ' Only departments and pack documents load AttachIndex. For any other type it keeps its
        ' value from before the load.
        Select Case lMTType
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeDepartment
                lAttachIndex = CInt(G_objService.SB_MyVal(rstRecord.Fields("EqualToCount").Value))
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypePackDocument
                lAttachIndex = CInt(G_objService.SB_MyVal(rstRecord.Fields("DocumentType").Value))
        End Select
        rstRecord.Close()
        Exit Function

ErrorHandler:
        LoadDataFromDB = False
        strErrorMsg = "数据装载错误:" + ErrorToString()
        ' Closes the recordset only if it was created and is still open, because the error may
        ' have occurred before or after it was opened.
        If Not rstRecord Is Nothing AndAlso rstRecord.State = ADODB.ObjectStateEnum.adStateOpen Then rstRecord.Close()
    End Function
	
    Private Function GetUpdateSQL() As String

        Dim strSql As String
        Dim strTemp As String

        ' Every SET item ends with a comma except DeleteFlag, which is appended last, so the list
        ' stays well formed whichever optional columns are included.
        strSql = "Update " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & " Set "

        strSql = strSql & G_objService.MT_GetMaintainFieldName(lMTType, 3) & "='" & G_objService.SB_FormatSQLString(strMainName) & "',"

        strTemp = G_objService.MT_GetMaintainFieldName(lMTType, 2)
        ' When a type has no sub number column, its mapping is empty or the literal '' text, and
        ' the column is left out of the statement.
        If strTemp <> "''" And strTemp <> "" Then
            strSql = strSql & strTemp & "='" & G_objService.SB_FormatSQLString(strSubNo) & "',"
        End If

        Select Case lMTType
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeDepartment
                ' The numeric flags and AttachIndex are written without quotes through CStr.
                strSql = strSql & "EqualToCount=" & CStr(lAttachIndex) & ","
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypePackDocument
                strSql = strSql & "DocumentType=" & CStr(lAttachIndex) & ","
        End Select

        strTemp = G_objService.MT_GetMaintainFieldName(lMTType, 4)
        If strTemp <> "''" And strTemp <> "" Then
            strSql = strSql & strTemp & "='" & G_objService.SB_FormatSQLString(strSubName) & "',"
        End If

        strSql = strSql & "SubLevel=" & CStr(lSubLevel) & ","

        strSql = strSql & "FatherNo='" & Replace(strFatherNo, "'", "''") & "',"
        If lMTType <> CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeEmployee Then
            strSql = strSql & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        End If
        strSql = strSql & "StandarCode='" & G_objService.SB_FormatSQLString(strStandardCode) & "',"
        strSql = strSql & "ValidFlag=" & CStr(lValidFlag) & ","
        strSql = strSql & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        strSql = strSql & "SectionNo='" & Replace(strSectionNo, "'", "''") & "',"
        strSql = strSql & "DepartmentNo='" & Replace(strDepartmentNo, "'", "''") & "',"
        ' The date is written as text in the yyyy-MM-dd HH:mm:ss format. For example, the cleared
        ' default becomes '1900-01-01 00:00:00'.
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & Replace(strMakingPersonNo, "'", "''") & "',"
        strSql = strSql & "DeleteFlag=" & CStr(lDeleteFlag)

        ' The key itself is never changed by an UPDATE. It only selects the row, so renaming a key
        ' means inserting a new record.
        strSql = strSql & " Where " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & "='" & Replace(strMainNo, "'", "''") & "'"

        GetUpdateSQL = strSql
    End Function

    Private Function GetInsertSQL() As String

        Dim strSql As String
        Dim strRight As String
        Dim strTemp As String

        ' Columns build up in strSql while the matching values build up in strRight, which starts
        ' with ") Values(". Both are joined at the end, for example T(K,N,...) followed by
        ' Values('ABC','name',...). Each column must therefore be appended in the same order as
        ' its value.
        strSql = "Insert Into " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & "("
        strRight = ") Values("

        strSql = strSql & G_objService.MT_GetMaintainFieldName(lMTType, 1) & ","
        ' The key and sub number are upper-cased again here, so a key such as "ab1" goes out as
        ' 'AB1'.
        strRight = strRight & "'" & G_objService.SB_FormatSQLString(UCase(strMainNo)) & "',"

        strSql = strSql & G_objService.MT_GetMaintainFieldName(lMTType, 3) & ","
        strRight = strRight & "'" & G_objService.SB_FormatSQLString(strMainName) & "',"


        strTemp = G_objService.MT_GetMaintainFieldName(lMTType, 2)
        If strTemp <> "''" And strTemp <> "" Then
            strSql = strSql & G_objService.MT_GetMaintainFieldName(lMTType, 2) & ","
            strRight = strRight & "'" & G_objService.SB_FormatSQLString(UCase(strSubNo)) & "',"
        End If

        Select Case lMTType
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeDepartment
                strSql = strSql & "EqualToCount,"
                strRight = strRight & CStr(lAttachIndex) & ","
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypePackDocument
                strSql = strSql & "DocumentType,"
                strRight = strRight & CStr(lAttachIndex) & ","
            Case CalvoBex.SysConst.MaintainTypeConstants.MaintainTypeSpeciesClass
                ' For SpeciesClass, GetAttachUserGroup receives both halves of the statement under
                ' construction, so that it can add to them before the common columns are appended.
                Call GetAttachUserGroup(strSql, strRight)
        End Select


        strTemp = G_objService.MT_GetMaintainFieldName(lMTType, 4)

        If strTemp <> "''" And strTemp <> "" Then
            strSql = strSql & G_objService.MT_GetMaintainFieldName(lMTType, 4) & ","
            strRight = strRight & "'" & G_objService.SB_FormatSQLString(strSubName) & "',"
        End If

        ' SectionNo, DepartmentNo, MakingDate and MakingPersonNo are not part of the INSERT. These
        ' four are written only by GetUpdateSQL.
        strSql = strSql & "SubLevel,FatherNo,Note,StandarCode,ClassNo,"
        strRight = strRight & CStr(lSubLevel) & ",'" & Replace(strFatherNo, "'", "''") & "','" & G_objService.SB_FormatSQLString(strNote) & "','" & G_objService.SB_FormatSQLString(strStandardCode) & "','" & G_objService.SB_FormatSQLString(strClassNo) & "',"
         
        strSql = strSql & "ValidFlag,DeleteFlag"
        ' DeleteFlag comes last and has no trailing comma, and the closing parenthesis is added
        ' below.
        strRight = strRight & CStr(lValidFlag) & "," & CStr(lDeleteFlag)

        strSql = strSql & strRight & ")"

        GetInsertSQL = strSql
    End Function

    Private Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusIsNew

        strMainNo = ""
        strSubNo = ""
        strMainName = ""
        strSubName = ""
        ' -1 marks AttachIndex as not set. Department and pack-document values replace it on load,
        ' and SetNewDefaultNo reads it to filter the numbering.
        lAttachIndex = -1

        lValidFlag = 1
        lDeleteFlag = 1
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandardCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        ' The date text is converted to a Date value. Because its year is 1900, it is the earliest
        ' date the MakingDate setter would also accept.
        dtMakingDate = "1900-01-01"
        strClassNo = ""
    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()
    End Sub

    Public Sub ChangeObjStatus()
        ' Only Old changes, to Changed. IsNew stays IsNew, so an edited new object is still
        ' inserted. Changed and Deleted are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusIsNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusOld
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

    Public Sub SetNewDefaultNo()
        Dim strAdd As String
        Dim strField As String
        Dim strTable As String

        strAdd = ""

        strTable = G_objService.MT_GetMaintainFieldName(lMTType, 0)
        strField = G_objService.MT_GetMaintainFieldName(lMTType, 1)
        ' For pack documents, numbering is counted only among rows with the same DocumentType.
        ' This lets each list type keep its own sequence.
        If lMTType = CalvoBex.SysConst.MaintainTypeConstants.MaintainTypePackDocument Then
            strAdd = " And DocumentType=" & CStr(lAttachIndex)
        End If
        ' The key is assigned directly to the field and not through MainNo, so the status is not
        ' changed.
        strMainNo = G_objService.SB_GetNextIndex(strTable, strField, strAdd, "")
        If lMTType = CalvoBex.SysConst.MaintainTypeConstants.MaintainTypePackDocument Then
            ' SH001 means no numbered row exists yet for this DocumentType, so the first number is
            ' moved into that type's range. Purchase lists start at SH100, product lists at SH200
            ' and inventory lists at SH300, while requisition and any other type keep SH001.
            If strMainNo = "SH001" Then
                Select Case lAttachIndex
                    Case CalvoBex.SysConst.PackListType.PackListRequisition
                    Case CalvoBex.SysConst.PackListType.PackListPurchase
                        strMainNo = "SH100"
                    Case CalvoBex.SysConst.PackListType.PackListProduct
                        strMainNo = "SH200"
                    Case CalvoBex.SysConst.PackListType.PackListInventory
                        strMainNo = "SH300"
                End Select
            End If
        End If
    End Sub

    Private Function CheckKeyExist(ByVal strNo As String) As Boolean

        Dim rstRecord As Recordset
        Dim strSql As String

        ' Only the key column is selected, because the query just tests whether a row exists.
        ' Quotes in the key are doubled in the same way as in LoadDataFromDB.
        strSql = "Select " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & " From " & G_objService.MT_GetMaintainFieldName(lMTType, 0) & " Where " & G_objService.MT_GetMaintainFieldName(lMTType, 1) & "= '" & Replace(strNo, "'", "''") & "'"
        rstRecord = G_objService.DB_ExecSelectSQL(strSql, False)

        If rstRecord.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rstRecord.Close()
    End Function


    Private Function GetLogString() As String
        ' Builds a line of the form "(Delete MT) -- ObjNo:key,subno,name|
        ' Type=type,valid,delete|", using "|" to separate the identity group from the type and
        ' flag group.
        GetLogString = "(Delete MT) -- ObjNo:" & strMainNo & "," & strSubNo & "," & strMainName & "|"
        GetLogString = GetLogString & " Type=" & Trim(CStr(lMTType)) & "," & Trim(CStr(lValidFlag)) & "," & Trim(CStr(lDeleteFlag)) & "|"
    End Function
End Class
