''' <summary>
''' Holds one SvcOrderVslvoyage row in memory and keeps lObjStatus in step with it. ClearData and
''' CopyFromDB leave it New, a successful load or save makes it Current, and any setter that really
''' changes a value turns Current into Dirty, so SaveToDB knows whether to insert, update or do
''' nothing. G_objService must refer to a connected service before any database method is called.
''' </summary>
Public Class SvcOrderVslvoyage
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice of SQL. Loading and clearing write the fields directly, so those
    ''' writes leave this status alone, while the public setters do not.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '业务对象状态
    ''' <summary>
    ''' The error paths below append to this text rather than replace it, except Delete's
    ''' missing-key case, which overwrites it.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    ''' <summary>
    ''' -1 means the object has no database row. ClearData sets it, and a successful insert replaces
    ''' it with the ID the database returns.
    ''' </summary>
    Private lOrderVslvoyageID As Integer
    Private strAgentNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private dtArriveDate As Date
    Private strLinerNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    Private strAirCarrierCode As String
    Private strMBLCode As String
    Private strVessleNameC As String
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lWholePartType As Integer
    Private strVessleNo As String
    Private strVessleCode As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is accepted. When DB_IsConnect is False, the method returns False
    ''' and G_objService keeps whatever it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If (objSvc.DB_IsConnect = True) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal nValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Comparing first means that assigning the value already held never runs
            ' ChangeObjStatus.
            If (lObjStatus <> nValue) Then
                Call ChangeObjStatus()
                lObjStatus = nValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal nValue As Integer)
            ' Changing the ID of a Current object makes it Dirty, and GetUpdateSQL then writes
            ' this object's fields over the row that has the new ID.
            If (lOrderVslvoyageID <> nValue) Then
                lOrderVslvoyageID = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal strValue As String)
            ' Like every setter here, a real change calls ChangeObjStatus, which marks a loaded
            ' record Dirty. VB string comparison treats Nothing and an empty string as equal, so
            ' swapping one for the other counts as no change.
            If (strAgentNo <> strValue) Then
                strAgentNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal strValue As String)
            If (strVessleName <> strValue) Then
                strVessleName = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal strValue As String)
            If (strVoyage <> strValue) Then
                strVoyage = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal nValue As Date)
            ' Date comparison includes the time of day, so setting the same day with a different
            ' hour counts as a change.
            If (dtShippingDate <> nValue) Then
                dtShippingDate = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArriveDate() As Date
        Get
            ArriveDate = dtArriveDate
        End Get
        Set(ByVal nValue As Date)
            If (dtArriveDate <> nValue) Then
                dtArriveDate = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal strValue As String)
            If (strLinerNo <> strValue) Then
                strLinerNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal strValue As String)
            If (strCarrierNo <> strValue) Then
                strCarrierNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = strOrderAgentNo
        End Get
        Set(ByVal strValue As String)
            If (strOrderAgentNo <> strValue) Then
                strOrderAgentNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirCarrierCode() As String
        Get
            AirCarrierCode = strAirCarrierCode
        End Get
        Set(ByVal strValue As String)
            If (strAirCarrierCode <> strValue) Then
                strAirCarrierCode = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal strValue As String)
            If (strMBLCode <> strValue) Then
                strMBLCode = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal strValue As String)
            If (strVessleNameC <> strValue) Then
                strVessleNameC = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal nValue As Integer)
            If (lAirSeaType <> nValue) Then
                lAirSeaType = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal nValue As Integer)
            If (lImExType <> nValue) Then
                lImExType = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholePartType() As Integer
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal nValue As Integer)
            If (lWholePartType <> nValue) Then
                lWholePartType = nValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(ByVal strValue As String)
            If (strVessleNo <> strValue) Then
                strVessleNo = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal strValue As String)
            If (strVessleCode <> strValue) Then
                strVessleCode = strValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    '名称: LoadFromDB
    '功能: 根据lKey读取船名航次资料
    '输入: 
    '         lKey Integer: 编号, 如果留空, 则读取当前记录
    '输出: True or False
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' The default of -1 means "reload the record already held". If none is held (ID -1 after
        ' ClearData), the function returns False at once without touching the fields or
        ' ErrorMessage.
        If (lKey < 0) Then lKey = lOrderVslvoyageID
        If (lKey < 0) Then Return False

        LoadFromDB = False
        If (G_objService.DB_IsConnect = True) Then
            ' LoadDataFromDB fills the fields but not the ID, so the ID is taken from lKey only
            ' once the row has been found and read.
            If (LoadDataFromDB(lKey) = True) Then
                lOrderVslvoyageID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set directly rather than through ObjStatus, so ChangeObjStatus does not run.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent

        Exit Function
L1:
        ' Any failure, including a missing row, wipes the object. For example, LoadFromDB(42) with
        ' no row 42 leaves ID -1, empty fields and status New, even if another record was held
        ' before.
        ClearData()
        ' ErrorToString() adds the text of the current runtime error. LoadDataFromDB sets no
        ' message of its own when the row is simply missing.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function

    '名称: CopyFromDB
    '功能: 根据lKey复制船名航次资料
    '输入: 
    '         lKey Integer: 编号, 如果留空, 则复制当前记录
    '输出: True or False
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If (lKey < 0) Then lKey = lOrderVslvoyageID
        If (lKey < 0) Then
            CopyFromDB = False
        ElseIf ((lKey = lOrderVslvoyageID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent)) Then
            Call ClearData(True)
            CopyFromDB = True
        ElseIf (LoadFromDB(lKey) = True) Then
            Call ClearData(True)
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    '名称: SaveToDB
    '功能: 将当前信息保存到数据库中
    '输入:
    '         lFromType SvcTabShareTypeConstants:
    '            1. 通过业务进入
    '            2. 通过账目进入
    '         lBillKey Integer: GBL, HBL / ABL, BL 记录ID
    '输出: True or False
    Public Function SaveToDB(ByVal lFromType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean

        On Error GoTo L1

        If (G_objService.DB_IsConnect = True) Then

            Dim strSQL As String

            ' The status picks the action: New inserts, Dirty updates, and Current has nothing to
            ' write but still reports success. Copy, or any other value, is an error.
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves the ID out, so the database assigns it and
                    ' DB_GetInsertID returns it. A value of 0 or below is treated as failure; that
                    ' value then stays in lOrderVslvoyageID while the status remains New.
                    lOrderVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lOrderVslvoyageID > 0) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent
                        SaveToDB = True
                        ' A negative lFromType skips linking, so the row is saved without being
                        ' attached to a bill. Otherwise the SQL from GetSetIDsString ties bill
                        ' lBillKey to the new ID; for example, bill 15 gets record 88. Linking
                        ' happens only on insert.
                        If CInt(lFromType) >= 0 Then
                            If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService,
                                                                               lFromType,
                                                                               CalvoBex.SysConst.SvcIDOrderBillConstants.sysIDOrderVslvoyage,
                                                                               lBillKey,
                                                                               lOrderVslvoyageID), False) Then
                                strErrorMsg = "关联单据错误!"
                                GoTo L1
                            End If
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDirty
                    strSQL = GetUpdateSQL()
                    ' The update rewrites every column of the row with the held ID. Its Boolean
                    ' result alone decides success.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
' Unlike LoadFromDB, a failure here keeps the fields and status, so the caller can remove the
' cause and call SaveToDB again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '名称: Delete
    '功能: 删除当前数据
    '输入: 
    '         lKey Integer: 编号
    '输出: True or False
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1
        ' Defaults to the held record. With none held (-1), the function stops with a message
        ' instead of running a delete.
        If (lKey < 0) Then lKey = lOrderVslvoyageID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If (G_objService.DB_IsConnect = True) Then
            ' lKey is an Integer, so CStr yields only digits and needs no quoting.
            strSQL = "Delete SvcOrderVslvoyage Where OrderVslvoyageID= " & CStr(lKey)
            If (G_objService.DB_ExecUpdateSQL(strSQL, False) = True) Then
                ' This status is set again by ClearData below. Both paths leave the object ready
                ' for a fresh insert.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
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

        ' The object is cleared whichever key was deleted. For example, Delete(7) while record 3
        ' is held removes row 7 and still resets this object to ID -1 and empty fields.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '名称: LoadDataFromDB
    '功能: 读取船名航次资料
    '输入: 
    '         lKey Integer: 编号
    '输出: True or False
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsTmp As ADODB.Recordset

        ' The key is an Integer, so the WHERE clause receives only digits.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderVslvoyage Where OrderVslvoyageID = " & CStr(lKey), False)
        ' No row: the function returns False without setting a message, and LoadFromDB treats this
        ' like any other failure by clearing the object.
        If (rsTmp.EOF = True) Then
            rsTmp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True
        ' Fields are assigned directly, bypassing the setters, so the status is untouched here;
        ' LoadFromDB sets it to Current afterwards.
        strAgentNo = G_objService.SB_MyTrim(rsTmp("AgentNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsTmp("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsTmp("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsTmp("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(rsTmp("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTmp("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rsTmp("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(rsTmp("OrderAgentNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(rsTmp("AirCarrierCode").Value)
        strMBLCode = G_objService.SB_MyTrim(rsTmp("MBLCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsTmp("VessleNameC").Value)
        ' If a stored number exceeds the Integer range, CInt raises an error and control jumps to
        ' L0 with some fields already overwritten. LoadFromDB's ClearData then wipes them.
        lAirSeaType = CInt(G_objService.SB_MyVal(rsTmp("AirSeaType").Value))
        lImExType = CInt(G_objService.SB_MyVal(rsTmp("ImExType").Value))
        lWholePartType = CInt(G_objService.SB_MyVal(rsTmp("WholePartType").Value))
        strVessleNo = G_objService.SB_MyTrim(rsTmp("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(rsTmp("VessleCode").Value)

        rsTmp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If (rsTmp IsNot Nothing) AndAlso (rsTmp.State = ADODB.ObjectStateEnum.adStateOpen) Then rsTmp.Close()
        LoadDataFromDB = False
        Exit Function

    End Function

    '名称: GetUpdateSQL
    '功能: 取更新船名航次资料的SQL语句
    '输入: 
    '输出: SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds one statement that sets every column. Text values go through SB_FormatSQLString
        ' inside single quotes, and numbers are written bare.
        strSQL = "Update SvcOrderVslvoyage Set "
        strSQL += "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL += "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL += "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        ' Dates are written as text that includes the time, so a cleared date becomes '1900-01-01
        ' 00:00:00'.
        strSQL += "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL += "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL += "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL += "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL += "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL += "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL += "AirSeaType=" & lAirSeaType & ","
        strSQL += "ImExType=" & lImExType & ","
        strSQL += "WholePartType=" & lWholePartType & ","
        strSQL += "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL += "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "'"
        ' The WHERE clause uses the held ID, so the statement only reaches a row when the object
        ' refers to an existing one, as it does when Dirty after a load or save.
        strSQL += " Where OrderVslvoyageID=" & lOrderVslvoyageID

        GetUpdateSQL = strSQL

    End Function

    '名称: GetInsertSQL
    '功能: 取插入新记录的SQL语句
    '输入: 
    '输出: SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The ID column is left out, so the database generates it and SaveToDB reads it back.
        strSQL = "Insert Into SvcOrderVslvoyage ("
        strSQL += "AgentNo,"
        strSQL += "VessleName,"
        strSQL += "Voyage,"
        strSQL += "ShippingDate,"
        strSQL += "ArriveDate,"
        strSQL += "LinerNo,"
        strSQL += "CarrierNo,"
        strSQL += "OrderAgentNo,"
        strSQL += "AirCarrierCode,"
        strSQL += "MBLCode,"
        strSQL += "VessleNameC,"
        strSQL += "AirSeaType,"
        strSQL += "ImExType,"
        strSQL += "WholePartType,"
        strSQL += "VessleNo,"
        strSQL += "VessleCode"
        ' The values must follow the same order as the 16 column names above. Adding a column
        ' means adding it to both lists at the same position.
        strSQL += ") Values("
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL + "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        ' Numeric columns are written without quotes; for example, lAirSeaType 2 contributes "2,".
        strSQL = strSQL + "" & lAirSeaType & ","
        strSQL = strSQL + "" & lImExType & ","
        strSQL = strSQL + "" & lWholePartType & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strVessleCode) & "'"
        strSQL += ")"

        GetInsertSQL = strSQL

    End Function

    '名称: ClearData
    '功能: 数据清空
    '输入: 
    '         bCopy Boolean: 已复制的数据对象
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' Status New and ID -1 are reset in every case, so the next SaveToDB inserts rather than
        ' updates.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew

        lOrderVslvoyageID = -1
        ' With bCopy True, all field values are kept, giving a duplicate of the current data that
        ' is ready to insert. With False, everything returns to the blank values also used by the
        ' constructor.
        If (bCopy = False) Then
            strAgentNo = ""
            strVessleName = ""
            strVoyage = ""
            ' Dates reset to 1900-01-01 rather than Date's default value, and an insert after
            ' clearing writes that date.
            dtShippingDate = CDate("1900-01-01")
            dtArriveDate = CDate("1900-01-01")
            strLinerNo = ""
            strCarrierNo = ""
            strOrderAgentNo = ""
            strAirCarrierCode = ""
            strMBLCode = ""
            strVessleNameC = ""
            lAirSeaType = 0
            lImExType = 0
            lWholePartType = 0
            strVessleNo = ""
            strVessleCode = ""
        End If

    End Sub

    ''' <summary>
    ''' Without this, the ID would start at Integer's default of 0, and LoadFromDB() with no key
    ''' would try row 0 instead of returning False.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Current changes, becoming Dirty. New stays New so an unsaved object is still inserted,
    ''' Dirty stays Dirty, and Copy is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew


            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDirty


            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCurrent
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDirty

            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusCopy


        End Select

    End Sub

End Class
