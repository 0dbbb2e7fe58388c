' Keeps one row of the DocFileAttach table in memory as an attachment record and moves it to and
' from the database through the shared service object G_objService, which SetService must supply
' first. LoadFromDB and its helper LoadDataFromDB read every column into private fields, including
' the binary FileData column. SaveToDB chooses between an INSERT and an UPDATE built as SQL
' strings, and then writes the binary separately through SavePicData. lObjStatus records whether
' the fields are new, unchanged since load, or edited, and property setters move it forward
' through ChangeObjStatus. Failures return False and add text to ErrorMessage rather than
' throwing.
Imports Microsoft.VisualBasic
Imports CalvoBex

Public Class OADocAtt

    ''' <summary>
    ''' Save state of the record: New means SaveToDB inserts, Load means nothing needs saving, and
    ''' Changed means SaveToDB updates. Load and Save set it directly, and setters change it only
    ''' through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Error handlers append to this text rather than replacing it, so a message from an earlier
    ''' failure stays in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. ClearData sets it to -1, which marks a record that is not yet in the
    ''' table. The default key of LoadFromDB, CopyFromDB and Delete falls back to this value.
    ''' </summary>
    Private lFileAttachID As Integer

    Private lFileManagmentID As Integer

    ''' <summary>
    ''' Binary content of the attachment, read with GetChunk on load and written with AppendChunk by
    ''' SavePicData. It is never part of the INSERT or UPDATE text.
    ''' </summary>
    Private oFileData As Object

    Private strFileName As String

    Private dtAttachDate As Date

    Private strSubDocumenNo As String

    Private strFileDocumentNo As String

    Private strFileSubstract As String

    Private strSubKeyCode As String

    Private strMakingPersonNo As String

    Private dtMakingDate As Date

    Private strLatestPersonNo As String

    Private dtLatestDate As Date

    Private strSubVersionCode As String

    Private lValidFlag As Integer

    Private dtValidate As Date

    Private lPrvLevel As Integer

    Private strIssuer As String

    Private dtIssueDate As Date

    Private strIssueHeader As String

    Private lFileSize As Integer

    Private lStoreType As Integer

    Private strLinkPath As String

    Private lPlayTimeCount As Integer

    Private lStatusFileType As Integer

    Private lFileAttachType As Integer

    ''' <summary>
    ''' Set by the FileData setter and by CopyFromDB, and cleared by ClearData. SavePicData writes the binary
    ''' column only while this is True.
    ''' </summary>
    Private bAttachChange As Boolean = False

#Region "Public Functions"
    ''' <summary>
    ''' Starts with the same defaults as ClearData: status New, ID -1, so a first SaveToDB inserts a
    ''' new row.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub
    ''' <summary>
    ''' Stores the service only when its database is connected, and returns False otherwise. Every
    ''' database call in this class goes through G_objService, so this must succeed before Load,
    ''' Save or Delete are used.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then

            G_objService = objSvc
            Return True

        End If
        Return False

    End Function

    ''' <summary>
    ''' Lets a caller force the save state, for example to Changed so that the next SaveToDB runs an
    ''' UPDATE even when no setter changed.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region

#Region "Public Property"
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so assigning a key alone
    ''' does not mark the record for saving. It only picks the row for a later LoadFromDB or Delete
    ''' with no argument.
    ''' </summary>
    Public Property FileAttachID() As Integer
        Get
            Return lFileAttachID
        End Get
        Set(ByVal Value As Integer)
            lFileAttachID = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the setters below, this one returns early when the value is unchanged, so assigning the
    ''' same value to a loaded record keeps it in Load state and SaveToDB does nothing.
    ''' </summary>
    Public Property FileManagmentID() As Integer
        Get
            Return lFileManagmentID
        End Get
        Set(ByVal Value As Integer)
            If lFileManagmentID = Value Then Return

            lFileManagmentID = Value

            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' This setter has no equality check. Any assignment marks a loaded record as Changed and sets
    ''' bAttachChange, so the next save rewrites the binary column.
    ''' </summary>
    Public Property FileData() As Object
        Get
            Return oFileData
        End Get
        Set(ByVal Value As Object)
            oFileData = Value
            ChangeObjStatus()
            bAttachChange = True
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return strFileName
        End Get
        Set(ByVal Value As String)
            If strFileName = Value Then Return

            strFileName = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property AttachDate() As Date
        Get
            Return dtAttachDate
        End Get
        Set(ByVal Value As Date)
            If dtAttachDate = Value Then Return

            dtAttachDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SubDocumenNo() As String
        Get
            Return strSubDocumenNo
        End Get
        Set(ByVal Value As String)
            If strSubDocumenNo = Value Then Return

            strSubDocumenNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property FileDocumentNo() As String
        Get
            Return strFileDocumentNo
        End Get
        Set(ByVal Value As String)
            If strFileDocumentNo = Value Then Return

            strFileDocumentNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property FileSubstract() As String
        Get
            Return strFileSubstract
        End Get
        Set(ByVal Value As String)
            If strFileSubstract = Value Then Return

            strFileSubstract = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SubKeyCode() As String
        Get
            Return strSubKeyCode
        End Get
        Set(ByVal Value As String)
            If strSubKeyCode = Value Then Return

            strSubKeyCode = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return

            strMakingPersonNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Return

            dtMakingDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo = Value Then Return

            strLatestPersonNo = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate = Value Then Return

            dtLatestDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property SubVersionCode() As String
        Get
            Return strSubVersionCode
        End Get
        Set(ByVal Value As String)
            If strSubVersionCode = Value Then Return

            strSubVersionCode = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Return

            lValidFlag = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Validate() As Date
        Get
            Return dtValidate
        End Get
        Set(ByVal Value As Date)
            If dtValidate = Value Then Return

            dtValidate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property PrvLevel() As Integer
        Get
            Return lPrvLevel
        End Get
        Set(ByVal Value As Integer)
            If lPrvLevel = Value Then Return

            lPrvLevel = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property Issuer() As String
        Get
            Return strIssuer
        End Get
        Set(ByVal Value As String)
            If strIssuer = Value Then Return

            strIssuer = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property IssueDate() As Date
        Get
            Return dtIssueDate
        End Get
        Set(ByVal Value As Date)
            If dtIssueDate = Value Then Return

            dtIssueDate = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property IssueHeader() As String
        Get
            Return strIssueHeader
        End Get
        Set(ByVal Value As String)
            If strIssueHeader = Value Then Return

            strIssueHeader = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property FileSize() As Integer
        Get
            Return lFileSize
        End Get
        Set(ByVal Value As Integer)
            If lFileSize = Value Then Return

            lFileSize = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property StoreType() As Integer
        Get
            Return lStoreType
        End Get
        Set(ByVal Value As Integer)
            If lStoreType = Value Then Return

            lStoreType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property LinkPath() As String
        Get
            Return strLinkPath
        End Get
        Set(ByVal Value As String)
            If strLinkPath = Value Then Return

            strLinkPath = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property PlayTimeCount() As Integer
        Get
            Return lPlayTimeCount
        End Get
        Set(ByVal Value As Integer)
            If lPlayTimeCount = Value Then Return

            lPlayTimeCount = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property StatusFileType() As Integer
        Get
            Return lStatusFileType
        End Get
        Set(ByVal Value As Integer)
            If lStatusFileType = Value Then Return

            lStatusFileType = Value

            ChangeObjStatus()
        End Set
    End Property

    Public Property FileAttachType() As Integer
        Get
            Return lFileAttachType
        End Get
        Set(ByVal Value As Integer)
            If lFileAttachType = Value Then Return

            lFileAttachType = Value

            ChangeObjStatus()
        End Set
    End Property

#End Region

#Region "Load/Save/Delete"
    ''' <summary>
    ''' Reads the row by key into the fields and sets the status to Load. With no argument the
    ''' current FileAttachID is used, and a key that is still negative returns False with no
    ''' message. A missing row also returns False and leaves lFileAttachID as it was.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then lKey = lFileAttachID
        If lKey < 0 Then Return False

        LoadFromDB = False

        ' With no connection, the error text is set and the fields are left untouched.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lFileAttachID = lKey
                LoadFromDB = True
            Else
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' The fields are assigned directly rather than through the setters, so the status is set
        ' here once after all of them are filled.
        lObjStatus = SysConst.SysObjStatusConstants.SysStatusLoad

        Exit Function
' Any runtime error during loading wipes every field back to the ClearData defaults, so a
' half-loaded record is never left behind.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Makes this object a copy of an existing row that is not yet saved. After it, FileAttachID is
    ''' -1, the status is New and bAttachChange is True. For example, CopyFromDB(42) loads row 42,
    ''' and the next SaveToDB inserts a new row with its own ID and writes row 42's binary into it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lFileAttachID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' The same row is already loaded, so the database is not read again. As on the reload path,
        ' the key is cleared and the status switched.
        If (lKey = lFileAttachID And lObjStatus = SysConst.SysObjStatusConstants.SysStatusLoad) Then
            lFileAttachID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysStatusNew
            bAttachChange = True
            Return True
        End If
        ' SubKeyCode is copied with the other fields, so SetFlowNo keeps it and does not generate
        ' a new code when the copy is inserted.
        If LoadFromDB(lKey) Then
            lFileAttachID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysStatusNew
            bAttachChange = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the record according to lObjStatus. The return value stays False on every path that
    ''' exits early, and a runtime error appends its text to ErrorMessage. A status of Load counts
    ''' as already saved.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysStatusNew

                    ' The flow number is generated before the INSERT text is built, so that the
                    ' new SubKeyCode is part of the inserted row.
                    SetFlowNo()
                    Dim strSql As String = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. A value of 0 or less
                    ' is treated as failure.
                    lFileAttachID = G_objService.DB_GetInsertID(strSql, False)

                    If lFileAttachID > 0 Then
                        ' The binary can only be written after the row exists and lFileAttachID
                        ' holds its key, because SavePicData selects the row by that key.
                        SavePicData()
                        lObjStatus = SysConst.SysObjStatusConstants.SysStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If

                Case SysConst.SysObjStatusConstants.SysStatusChanged
                    ' On update, the binary is written before the UPDATE text runs. Both use the
                    ' same unchanged lFileAttachID.
                    SavePicData()
                    Dim strSql As String = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If
                ' Nothing was edited since load or the last save, so there is no database round
                ' trip.
                Case SysConst.SysObjStatusConstants.SysStatusLoad
                    Return True
                ' Any other status, such as SysStatusDelete, is refused with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with the current FileAttachID when no key is passed.
    ''' Deleting a different key leaves this object's fields and status alone. With no key
    ''' available, the method fails with a message before touching the database.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        If lKey < 0 Then lKey = lFileAttachID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSql As String = "Delete From DocFileAttach Where FileAttachID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' The status is reset here, but the ClearData call below resets it again along
                ' with every field.
                If lKey = lFileAttachID Then lObjStatus = SysConst.SysObjStatusConstants.SysStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' After a successful delete of the current row, every field is reset and FileAttachID becomes -1, so a later
        ' SaveToDB would insert a new row.
        If lKey = lFileAttachID Then ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

#End Region

#Region "SQL Function"

    'Load
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Fills every field from the row with the given key. It returns False when the row is
        ' missing or a runtime error occurs, and True once the row is found.
        On Error GoTo L0


        ' The key is an Integer turned to text with CStr, so only digits and a sign can appear in
        ' the WHERE clause.
        Dim rsTmp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From DocFileAttach Where FileAttachID = " & CStr(lKey), False)

        ' An empty result is not an error: the recordset is closed and False is returned with no
        ' message, so LoadFromDB leaves lFileAttachID unchanged.
        If rsTmp.EOF Then
            rsTmp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True


        ' SB_MyVal, SB_MyTrim and DB_MyDate turn each column value into the field's type before it
        ' is stored.
        lFileManagmentID = G_objService.SB_MyVal(rsTmp("FileManagmentID").Value)
        strFileName = G_objService.SB_MyTrim(rsTmp("FileName").Value)
        dtAttachDate = G_objService.DB_MyDate(rsTmp("AttachDate").Value)
        strSubDocumenNo = G_objService.SB_MyTrim(rsTmp("SubDocumenNo").Value)
        strFileDocumentNo = G_objService.SB_MyTrim(rsTmp("FileDocumentNo").Value)
        strFileSubstract = G_objService.SB_MyTrim(rsTmp("FileSubstract").Value)
        strSubKeyCode = G_objService.SB_MyTrim(rsTmp("SubKeyCode").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp("LatestDate").Value)
        strSubVersionCode = G_objService.SB_MyTrim(rsTmp("SubVersionCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp("ValidFlag").Value)
        dtValidate = G_objService.DB_MyDate(rsTmp("Validate").Value)
        lPrvLevel = G_objService.SB_MyVal(rsTmp("PrvLevel").Value)
        strIssuer = G_objService.SB_MyTrim(rsTmp("Issuer").Value)
        dtIssueDate = G_objService.DB_MyDate(rsTmp("IssueDate").Value)
        strIssueHeader = G_objService.SB_MyTrim(rsTmp("IssueHeader").Value)
        lFileSize = G_objService.SB_MyVal(rsTmp("FileSize").Value)
        lStoreType = G_objService.SB_MyVal(rsTmp("StoreType").Value)
        strLinkPath = G_objService.SB_MyTrim(rsTmp("LinkPath").Value)
        lPlayTimeCount = G_objService.SB_MyVal(rsTmp("PlayTimeCount").Value)
        lStatusFileType = G_objService.SB_MyVal(rsTmp("StatusFileType").Value)
        lFileAttachType = G_objService.SB_MyVal(rsTmp("FileAttachType").Value)

        ' GetChunk reads at most 20,000,000 bytes of the binary column, so larger content is cut
        ' to that length.
        oFileData = rsTmp("FileData").GetChunk(20000000)
        rsTmp.Close()

        Exit Function
L0:
        ' The recordset is closed on the error path only when it was opened and is still open.
        If rsTmp IsNot Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    'Update SQL String
    Private Function GetUpdateSQL() As String

        ' Builds the UPDATE for the current key. Text fields go through SB_FormatSQLString inside
        ' single quotes, numbers through CStr, and dates through the yyyy-MM-dd HH:mm:ss pattern.
        ' For example, lFileAttachID 7 ends the statement with "Where FileAttachID=7".
        Dim strSql As String

        strSql = "Update DocFileAttach Set "
        strSql = strSql & "FileManagmentID=" & CStr(lFileManagmentID) & ","
        strSql = strSql & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSql = strSql & "AttachDate='" & Format(dtAttachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "SubDocumenNo='" & G_objService.SB_FormatSQLString(strSubDocumenNo) & "',"
        strSql = strSql & "FileDocumentNo='" & G_objService.SB_FormatSQLString(strFileDocumentNo) & "',"
        strSql = strSql & "FileSubstract='" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
        strSql = strSql & "SubKeyCode='" & G_objService.SB_FormatSQLString(strSubKeyCode) & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' LatestDate and LatestPersonNo are not taken from their properties. The update always
        ' stamps the current clock time and the user text from LG_GetParaStr(101).
        strSql = strSql & "LatestDate='" & Format(Now(), "yyyy-MM-dd HH:mm:ss ") & "',"
        strSql = strSql & "LatestPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSql = strSql & "SubVersionCode='" & G_objService.SB_FormatSQLString(strSubVersionCode) & "',"
        strSql = strSql & "ValidFlag=" & CStr(lValidFlag) & ","
        strSql = strSql & "Validate='" & Format(dtValidate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "PrvLevel=" & CStr(lPrvLevel) & ","
        strSql = strSql & "Issuer='" & G_objService.SB_FormatSQLString(strIssuer) & "',"
        strSql = strSql & "IssueDate='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "IssueHeader='" & G_objService.SB_FormatSQLString(strIssueHeader) & "',"
        strSql = strSql & "FileSize=" & CStr(lFileSize) & ","
        strSql = strSql & "StoreType=" & CStr(lStoreType) & ","
        strSql = strSql & "LinkPath='" & G_objService.SB_FormatSQLString(strLinkPath) & "',"
        strSql = strSql & "PlayTimeCount=" & CStr(lPlayTimeCount) & ","
        strSql = strSql & "StatusFileType=" & CStr(lStatusFileType) & ","
        strSql = strSql & "FileAttachType=" & CStr(lFileAttachType) & ""
        strSql = strSql & " Where FileAttachID=" & CStr(lFileAttachID)
        Return strSql

    End Function

    'Insert SQL String
    Private Function GetInsertSQL() As String

        ' Builds the INSERT with 24 columns, and the values list below must stay in the same
        ' order. FileAttachID is absent because the database assigns it, and FileData is absent
        ' because SavePicData writes it afterwards.
        Dim strSql As String

        strSql = "Insert Into DocFileAttach ("
        strSql = strSql & "FileManagmentID,"
        strSql = strSql & "FileName,"
        strSql = strSql & "AttachDate,"
        strSql = strSql & "SubDocumenNo,"
        strSql = strSql & "FileDocumentNo,"
        strSql = strSql & "FileSubstract,"
        strSql = strSql & "SubKeyCode,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "LatestPersonNo,"
        strSql = strSql & "LatestDate,"
        strSql = strSql & "SubVersionCode,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "Validate,"
        strSql = strSql & "PrvLevel,"
        strSql = strSql & "Issuer,"
        strSql = strSql & "IssueDate,"
        strSql = strSql & "IssueHeader,"
        strSql = strSql & "FileSize,"
        strSql = strSql & "StoreType,"
        strSql = strSql & "LinkPath,"
        strSql = strSql & "PlayTimeCount,"
        strSql = strSql & "StatusFileType,"
        strSql = strSql & "FileAttachType"
        strSql = strSql & ") Values("

        ' Each value below matches, by position, the column named at the same place in the list
        ' above.
        strSql = strSql & CStr(lFileManagmentID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSql = strSql & "'" & Format(dtAttachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubDocumenNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFileDocumentNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFileSubstract) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubKeyCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' MakingDate and LatestDate both get the current time on insert, so the values in
        ' dtMakingDate and dtLatestDate are not written. LatestPersonNo comes from
        ' LG_GetParaStr(101) as in the update.
        strSql = strSql & "'" & Format(Now(), "yyyy-MM-dd HH:mm:ss ") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSql = strSql & "'" & Format(Now(), "yyyy-MM-dd HH:mm:ss ") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubVersionCode) & "',"
        strSql = strSql & CStr(lValidFlag) & ","
        strSql = strSql & "'" & Format(dtValidate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & CStr(lPrvLevel) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strIssuer) & "',"
        strSql = strSql & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strIssueHeader) & "',"
        strSql = strSql & CStr(lFileSize) & ","
        strSql = strSql & CStr(lStoreType) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLinkPath) & "',"
        strSql = strSql & CStr(lPlayTimeCount) & ","
        strSql = strSql & CStr(lStatusFileType) & ","
        strSql = strSql & CStr(lFileAttachType) & ""
        strSql = strSql & ")"
        Return strSql

    End Function

#End Region

    ''' <summary>
    ''' Resets every field to the default of a new, unsaved record and sets the status to New. It
    ''' leaves strErrorMsg alone, so earlier error text survives a reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysStatusNew

        lFileAttachID = -1

        lFileManagmentID = -1

        oFileData = Nothing

        strFileName = ""

        ' The text is converted implicitly to a Date, and this value is the "no date" default for
        ' every date field.
        dtAttachDate = "1900-01-01"

        strSubDocumenNo = ""

        strFileDocumentNo = ""

        strFileSubstract = ""

        strSubKeyCode = ""

        strMakingPersonNo = ""

        dtMakingDate = "1900-01-01"

        strLatestPersonNo = ""

        dtLatestDate = "1900-01-01"

        strSubVersionCode = ""

        ' A new record starts with ValidFlag 1, while the other integer fields start at 0 and the
        ' two IDs at -1.
        lValidFlag = 1

        dtValidate = "1900-01-01"

        lPrvLevel = 0

        strIssuer = ""

        dtIssueDate = "1900-01-01"

        strIssueHeader = ""

        lFileSize = 0

        lStoreType = 0

        strLinkPath = ""

        lPlayTimeCount = 0

        lStatusFileType = 0

        lFileAttachType = 0

        ' With this flag False, a save writes no binary until FileData is assigned or CopyFromDB
        ' sets the flag.
        bAttachChange = False

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only moves Load to Changed. A New record stays New, so an edited new record is still
    ''' inserted. Changed and Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysStatusNew
            Case SysConst.SysObjStatusConstants.SysStatusChanged
            Case SysConst.SysObjStatusConstants.SysStatusLoad
                lObjStatus = SysConst.SysObjStatusConstants.SysStatusChanged
            Case SysConst.SysObjStatusConstants.SysStatusDelete
        End Select
    End Sub
    ''' <summary>
    ''' Writes oFileData into the FileData column of the row with the current key, and does so only
    ''' when bAttachChange is set. It needs lFileAttachID to point at an existing row. When no row
    ''' matches, nothing is written and no error is raised.
    ''' </summary>
    Private Sub SavePicData()
        Dim rsWork As New ADODB.Recordset
        If bAttachChange Then
            Dim strSql As String = "Select FileData From DocFileAttach Where FileAttachID = " & CStr(lFileAttachID)
            ' The recordset is opened with a static cursor and optimistic locking, which makes the
            ' fetched row updatable, so AppendChunk and Update can write through it.
            G_objService.DB_GetRecordSet(rsWork, strSql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic, -1)
            If Not rsWork.EOF Then
                rsWork("FileData").AppendChunk(oFileData)
                rsWork.Update()
            End If
            rsWork.Close()
        End If
    End Sub
    ''' <summary>
    ''' Generates a document flow number for SubKeyCode only when it is empty, so a code set by the
    ''' caller, or one copied by CopyFromDB, is kept on insert.
    ''' </summary>
    Private Sub SetFlowNo()
        If strSubKeyCode.Length = 0 Then strSubKeyCode = G_objService.FL_GenerateFlowNo(CalvoBex.SysConst.SysFlowCodeConstants.SYS_FILECODE_DOC, "")
    End Sub


End Class
