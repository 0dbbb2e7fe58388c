' Keeps one row of the FinTsVoucherMain table in memory and moves it to and from the database
' through the service object in G_objService. SetService must supply a connected service before
' LoadFromDB, CopyFromDB, SaveToDB or Delete can reach the database. A status field drives saving.
' ClearData puts the object in New, a successful load or save makes it Current, and any setter
' that changes a column value turns Current into Dirty. SaveToDB then inserts a New object,
' updates a Dirty one by VoucherMainID and runs no SQL for a Current one, while failures return
' False and leave text in ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB
Public Class FinTsVoucherMain
    Inherits SysBaseCargo
    '对象状态与错误信息	注意,错误信息非对象状态 
    Private lObjStatus As SysObjStatusConstants  '0-new,1-current 2-dirty 3 Error!
    ''' <summary>
    ''' Only the failure paths of SaveToDB and Delete set this, and nothing clears it. ErrorMessage
    ''' can therefore still show an older error after a later call succeeds, so read it only after a
    ''' False return.
    ''' </summary>
    Private strErrorMsg As String

    Sub New()
        ' Every instance starts as a blank New record with VoucherMainID -1, so a first SaveToDB
        ' inserts.
        SetDefaultNew()    '设置对象默认常值
    End Sub
    Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is stored only when it reports an open connection. Otherwise G_objService
        ' keeps whatever it held and False is returned.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
#Region "属性(含保护属性)	"
    Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' This writes the status directly, without ChangeObjStatus. Setting New on a Current
            ' object, for example, makes the next SaveToDB insert the fields as another row,
            ' because GetInsertSQL leaves the ID out.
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
    Dim lVoucherMainID As Int32 '    编号
    ''' <summary>
    ''' Changing the ID does not mark the object Dirty. It only picks the row that LoadFromDB,
    ''' CopyFromDB and Delete use by default and the row an update targets.
    ''' </summary>
    Property VoucherMainID() As Int32
        Get
            VoucherMainID = lVoucherMainID
        End Get
        Set(ByVal Value As Int32)
            lVoucherMainID = Value
        End Set
    End Property
    Dim lVoucherMainType As Int32 '    单据类型分类(1-付款单,2-收款单,3-借款单,4-收入单,5-利润单,9-转账单,-1-汇总单据组)
    Property VoucherMainType() As Int32
        Get
            VoucherMainType = lVoucherMainType
        End Get
        Set(ByVal Value As Int32)
            ' Comparing first means that assigning the value already held leaves the status alone.
            ' On a Current object with type 2, setting 2 keeps it Current and setting 5 makes it
            ' Dirty.
            If lVoucherMainType <> Value Then
                lVoucherMainType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lVoucherFinType As Int32 '    票据类型：1代表普通发票;2代表通用发票;9代表代收单据;-1代表暂收单据.
    Property VoucherFinType() As Int32
        Get
            VoucherFinType = lVoucherFinType
        End Get
        Set(ByVal Value As Int32)
            If lVoucherFinType <> Value Then
                lVoucherFinType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lVCdtDbtType As Int32 '    Cdt-金额金额是贷方的单据
    Property VCdtDbtType() As Int32
        Get
            VCdtDbtType = lVCdtDbtType
        End Get
        Set(ByVal Value As Int32)
            If lVCdtDbtType <> Value Then
                lVCdtDbtType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lAirSeaType As Int32 '    空海运标识
    Property AirSeaType() As Int32
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Int32)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lImExType As Int32 '    进出口标识;空海通运 1代表进口 2代表出口
    Property ImExType() As Int32
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Int32)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim lBalanceType As Int32 '    平帐标识
    Property BalanceType() As Int32
        Get
            BalanceType = lBalanceType
        End Get
        Set(ByVal Value As Int32)
            If lBalanceType <> Value Then
                lBalanceType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strDepartmentNo As String
    Property DepartmentNo() As String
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
    Dim strSectionNo As String
    Property SectionNo() As String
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
    Dim dtMakingDate As Date
    Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared with their time of day, so a change in the time alone also marks
            ' the object Dirty.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Dim strMakingPersonNo As String
    Property MakingPersonNo() As String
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
    Dim strVoucherMainName As String
    Property VoucherMainName() As String
        Get
            VoucherMainName = strVoucherMainName
        End Get
        Set(ByVal Value As String)
            If strVoucherMainName <> Value Then
                strVoucherMainName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region
#Region "数据加载	"
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key means the object's own ID is used. A blank object has ID -1, so a call
        ' with no key fails without querying. Key 0 is not rejected here.
        If lKey < 0 Then lKey = lVoucherMainID


        If lKey < 0 Then LoadFromDB = False : Exit Function


        ' The ID and Current status are set here, because LoadDataFromDB fills only the column
        ' fields.
        If LoadDataFromDB(lKey) = True Then
            lVoucherMainID = lKey
            lObjStatus = SysObjStatusConstants.SYS_OBJ_Current
            LoadFromDB = True
        Else
            ' After a failed read every field is reset, so the object becomes a blank New record
            ' rather than keeping its previous contents.
            Call ClearData(False)
            LoadFromDB = False
        End If
    End Function
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库拷贝到Cargo对象,不改变数据库
        '对象保持新状态,VoucherMainId = Nothing
        If lKey < 0 Then lKey = lVoucherMainID


        If lKey < 0 Then CopyFromDB = False : Exit Function


        ' The object already holds this saved row unchanged, so the values in memory are reused
        ' without a database read. As on the reload path, the ID is dropped to -1.
        If lKey = lVoucherMainID And lObjStatus = SysObjStatusConstants.SYS_OBJ_Current Then
            lVoucherMainID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_New
            CopyFromDB = True : Exit Function
        End If


        ' LoadFromDB clears the object when its read fails, so a failed copy also leaves a blank
        ' New record with ID -1.
        If LoadFromDB(lKey) = True Then
            lVoucherMainID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
#End Region
#Region "数据保存	"
    Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        ' An exception from building the SQL or from the service becomes False, with its message
        ' in ErrorMessage, and the status stays as it was.
        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_New
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the ID directly. A result of 0 or less counts as
                    ' failure and stays in VoucherMainID while the status remains New, so a retry
                    ' inserts again.
                    lVoucherMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lVoucherMainID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_Current
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.SYS_OBJ_Dirty
                    ' The update targets the row named by lVoucherMainID, so that field must still
                    ' hold the loaded or inserted ID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_Current
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.SYS_OBJ_Current
                    ' Nothing has changed since the last load or save, so no SQL runs.
                    SaveToDB = True
                Case Else
                    ' This is reached for SYS_OBJ_Error or any other unhandled status. Saving
                    ' stays refused until ObjStatus or ClearData resets the status.
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = lVoucherMainID


        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!" : Delete = False
            Exit Function
        End If


        ' The row is read first so that a missing key fails before any delete runs. This also
        ' overwrites the fields in memory. They are not cleared if the read fails, and the object is
        ' reset to a blank New record if the delete then fails.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!" : Delete = False
            Exit Function
        End If

        ' The key is an Int32, so concatenation yields plain digits: key 42 gives "...Where
        ' VoucherMainID= 42".
        strSQL = "Delete From FinTsVoucherMain Where VoucherMainID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SYS_OBJ_New
                ' Clearing after success leaves the object no longer referring to the deleted row.
                Call ClearData(False)
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Call ClearData(False)
                Delete = False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Call ClearData(False)
            Delete = False
        End Try
    End Function
#End Region
#Region "内部函数	"
    ''' <summary>
    ''' Reads one row by key and copies its columns into the fields through the service's conversion
    ''' helpers. It returns False when the result is Nothing or has zero rows. An exception partway
    ''' through leaves the fields assigned before it overwritten, logs through Sys_WriteDebug and
    ''' returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Try
            Dim rsData As DataTable
            rsData = G_objService.DB_ExecSelectSQLTable("Select * From FinTsVoucherMain Where VoucherMainID= " & lKey, False)
            If rsData Is Nothing Then LoadDataFromDB = False : Exit Function
            If rsData.Rows.Count = 0 Then LoadDataFromDB = False : Exit Function

            ' SB_MyVal's result goes through CInt, so each numeric column must fit an Int32.
            lVoucherMainType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("VoucherMainType")))
            lVoucherFinType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("VoucherFinType")))
            lVCdtDbtType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("VCdtDbtType")))
            lAirSeaType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("AirSeaType")))
            lImExType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("ImExType")))
            lBalanceType = CInt(G_objService.SB_MyVal(rsData.Rows(0)("BalanceType")))
            strDepartmentNo = G_objService.SB_MyTrim(rsData.Rows(0)("DepartmentNo"))
            strSectionNo = G_objService.SB_MyTrim(rsData.Rows(0)("SectionNo"))
            dtMakingDate = G_objService.DB_MyDate(rsData.Rows(0)("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(rsData.Rows(0)("MakingPersonNo"))
            strVoucherMainName = G_objService.SB_MyTrim(rsData.Rows(0)("VoucherMainName"))

            LoadDataFromDB = True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("FinTsVoucherMain.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try
    End Function
    ''' <summary>
    ''' All eleven column fields are written back whether they changed or not. Strings pass through
    ''' SB_FormatSQLString inside single quotes, and the date becomes text in the 24-hour pattern
    ''' yyyy-MM-dd HH:mm:ss. With type 2 and ID 15 the text starts "Update FinTsVoucherMain Set
    ''' VoucherMainType =2," and ends " Where VoucherMainID =15".
    ''' </summary>
    Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update FinTsVoucherMain Set "
        strSQL &= "VoucherMainType =" & lVoucherMainType & ","
        strSQL &= "VoucherFinType =" & lVoucherFinType & ","
        strSQL &= "VCdtDbtType =" & lVCdtDbtType & ","
        strSQL &= "AirSeaType =" & lAirSeaType & ","
        strSQL &= "ImExType =" & lImExType & ","
        strSQL &= "BalanceType =" & lBalanceType & ","
        strSQL &= "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "VoucherMainName ='" & G_objService.SB_FormatSQLString(strVoucherMainName) & "'"
        strSQL &= " Where VoucherMainID =" & lVoucherMainID
        Return strSQL
    End Function
    ''' <summary>
    ''' The same eleven columns appear in matching order in the column list and the Values list, so
    ''' adding a column means adding it to both at the same position. VoucherMainID is not written,
    ''' and SaveToDB takes the new ID from DB_GetInsertID.
    ''' </summary>
    Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into FinTsVoucherMain ("
        strSQL &= "VoucherMainType,"
        strSQL &= "VoucherFinType,"
        strSQL &= "VCdtDbtType,"
        strSQL &= "AirSeaType,"
        strSQL &= "ImExType,"
        strSQL &= "BalanceType,"
        strSQL &= "DepartmentNo,"
        strSQL &= "SectionNo,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "VoucherMainName"
        strSQL &= ") Values("
        strSQL &= lVoucherMainType & ","
        strSQL &= lVoucherFinType & ","
        strSQL &= lVCdtDbtType & ","
        strSQL &= lAirSeaType & ","
        strSQL &= lImExType & ","
        strSQL &= lBalanceType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strVoucherMainName) & "'"
        strSQL &= ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets the status to New, the ID to -1, the numbers to 0, the strings to empty and the date
    ''' to a fixed default. The constructor gives this same blank state. The -1 ID is what makes
    ''' later keyless calls fail early.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SYS_OBJ_New
        lVoucherMainID = -1
        lVoucherMainType = 0
        lVoucherFinType = 0
        lVCdtDbtType = 0
        lAirSeaType = 0
        lImExType = 0
        lBalanceType = 0
        strDepartmentNo = ""
        strSectionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strVoucherMainName = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Each column setter calls this after a real change. Only Current moves to Dirty. A New object
    ''' stays New so it is still inserted, Dirty stays Dirty, and Error stays Error so SaveToDB
    ''' keeps refusing.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_New
            Case SysObjStatusConstants.SYS_OBJ_Dirty
            Case SysObjStatusConstants.SYS_OBJ_Current
                lObjStatus = SysObjStatusConstants.SYS_OBJ_Dirty
            Case SysObjStatusConstants.SYS_OBJ_Error
        End Select
    End Sub
#End Region

End Class
