' Keeps one row of the VslvoyagePort table in memory and reads, inserts, updates or deletes it
' through the service object given to SetService. The row holds vessel names, voyage, IMO and
' vessel codes, five port and anchor dates, port region, carrier and agent fields. LoadFromDB
' fills the fields from a row and sets stsNormal, and a setter that really changes a value moves
' the object to stsChanged. SaveToDB chooses between INSERT and UPDATE from that state before
' returning to stsNormal. CopyFromDB turns a loaded row into a new unsaved one by setting the ID
' to -1, and Delete removes the row and blanks the object. Failures come back as False with text
' in ErrorMessage, and dates with no value are held as 1900-01-01.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class VslvoyagePort
    Inherits SysBaseCargo

    '================定义成员变量================
    Private lObjStatus As SysObjStatusConstants   '对象状态
    ''' <summary>
    ''' The error handlers append ErrorToString to whatever is already here, and ClearData leaves it
    ''' alone, so after several failures this holds the texts of all of them.
    ''' </summary>
    Private strErrorMsg As String       '存贮错误信息

    '***************************************************************************
    '*这里是应不同客户需要所新增或者更改的
    '***************************************************************************
    Private lVslvoyagePortID As Int32 ' 船公司航线港口表ID NULL
    Private strVessleNameE As String ' 船名:英文
    Private strVessleNameC As String ' 船名
    Private strVoyage As String ' 航次
    Private strIMOCode As String ' IMO代码
    Private strVessleCode As String ' 代码
    ''' <summary>
    ''' All five dates use 1900-01-01 as the empty value set by ClearData, and that value is written
    ''' to the database as it stands.
    ''' </summary>
    Private dtPortOpenDate As DateTime ' 开港日期 DateTime (8)
    Private dtPortCutDate As DateTime ' 截港日期 DateTime (8)
    Private dtAnchorDate As DateTime ' 落锚日期
    Private dtETDDate As DateTime ' 预计离锚日期
    Private dtATDDate As DateTime ' 实际离锚日期
    Private strPortReginNo As String ' 港口区域代码
    Private strPortReginName As String ' 港口区域名
    Private strCarrierNo As String ' 承运商代码Button_Option(05)
    Private strCarrierCode As String ' 承运商代码
    Private strBKAgentName As String ' 代理名

    Public Sub New()
        MyBase.New()
        ' Construction runs ClearData, giving stsNew, ID -1, empty strings and 1900-01-01 dates.
        SetDefaultNew()
    End Sub

    '================公共接口代码================

    '设置服务
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A disconnected service is rejected, and the earlier one stays in G_objService.
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus: stsNew forces the next SaveToDB to
            ' insert, and stsChanged forces an update of the current ID.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '返回错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '***************************************************************************
    '*这里是应不同客户需要所新增或者更改的
    '***************************************************************************
    ' 船公司航线港口表ID NULL
    Public Property VslvoyagePortID() As Int32
        Get
            VslvoyagePortID = lVslvoyagePortID
        End Get
        Set(ByVal Value As Int32)
            ' The status is not changed here; the ID only picks the default key for LoadFromDB,
            ' CopyFromDB and Delete, e.g. VslvoyagePortID = 5 then Delete() removes row 5.
            lVslvoyagePortID = Value
        End Set
    End Property
    ' 船名:英文
    Public Property VessleNameE() As String
        Get
            VessleNameE = strVessleNameE
        End Get
        Set(ByVal Value As String)
            ' Same-value assignments are ignored, so writing back unchanged values does not dirty
            ' a loaded object; VB string comparison treats Nothing and "" as equal.
            If strVessleNameE <> Value Then
                strVessleNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 船名
    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 航次
    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' IMO代码
    Public Property IMOCode() As String
        Get
            IMOCode = strIMOCode
        End Get
        Set(ByVal Value As String)
            If strIMOCode <> Value Then
                strIMOCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 代码
    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal Value As String)
            If strVessleCode <> Value Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 开港日期 DateTime (8)
    Public Property PortOpenDate() As DateTime
        Get
            PortOpenDate = dtPortOpenDate
        End Get
        Set(ByVal Value As DateTime)
            ' The DateTime comparison includes the time part, so changing only the hour of a date
            ' still marks the object changed.
            If dtPortOpenDate <> Value Then
                dtPortOpenDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 截港日期 DateTime (8)
    Public Property PortCutDate() As DateTime
        Get
            PortCutDate = dtPortCutDate
        End Get
        Set(ByVal Value As DateTime)
            If dtPortCutDate <> Value Then
                dtPortCutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 落锚日期
    Public Property AnchorDate() As DateTime
        Get
            AnchorDate = dtAnchorDate
        End Get
        Set(ByVal Value As DateTime)
            If dtAnchorDate <> Value Then
                dtAnchorDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 预计离锚日期
    Public Property ETDDate() As DateTime
        Get
            ETDDate = dtETDDate
        End Get
        Set(ByVal Value As DateTime)
            If dtETDDate <> Value Then
                dtETDDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 实际离锚日期
    Public Property ATDDate() As DateTime
        Get
            ATDDate = dtATDDate
        End Get
        Set(ByVal Value As DateTime)
            If dtATDDate <> Value Then
                dtATDDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 港口区域代码
    Public Property PortReginNo() As String
        Get
            PortReginNo = strPortReginNo
        End Get
        Set(ByVal Value As String)
            If strPortReginNo <> Value Then
                strPortReginNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 港口区域名
    Public Property PortReginName() As String
        Get
            PortReginName = strPortReginName
        End Get
        Set(ByVal Value As String)
            If strPortReginName <> Value Then
                strPortReginName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 承运商代码Button_Option(05)
    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 承运商代码
    Public Property CarrierCode() As String
        Get
            CarrierCode = strCarrierCode
        End Get
        Set(ByVal Value As String)
            If strCarrierCode <> Value Then
                strCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 代理名
    Public Property BKAgentName() As String
        Get
            BKAgentName = strBKAgentName
        End Get
        Set(ByVal Value As String)
            If strBKAgentName <> Value Then
                strBKAgentName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '***************************************************************************

    '装入一个单证,并设置对象的状态为stsNormal
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo errproc
        Dim bGet As Boolean

        ' The default -1 falls back to the current ID; a blank object with ID -1 returns False at
        ' once with no message.
        If lKey < 0 Then lKey = lVslvoyagePortID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        bGet = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False without text when no row matches, and the object then
            ' keeps its previous ID and status.
            If LoadDataFromDB(lKey) Then
                lVslvoyagePortID = lKey
                bGet = True
            Else
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        lObjStatus = SysObjStatusConstants.stsNormal '状态设置为读出 
        LoadFromDB = bGet
        Exit Function
errproc:
        ' ClearData on a runtime error discards whatever LoadDataFromDB had already copied in,
        ' leaving a blank stsNew object.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '从数据库中拷贝一个单证到对象，此时的对象状态为stsNew	
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bRet As Boolean

        If lKey < 0 Then lKey = lVslvoyagePortID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' When this key is already loaded and unmodified, the copy is made in memory without a
        ' read. As on the reload path, the ID drops to -1 and stsNew makes SaveToDB insert.
        bRet = (lKey = lVslvoyagePortID) And (lObjStatus = SysObjStatusConstants.stsNormal)
        If bRet Then
            lVslvoyagePortID = -1
            lObjStatus = SysObjStatusConstants.stsNew
            CopyFromDB = True
            Exit Function
        End If

        ' A reload happens when the key differs or the object is not stsNormal, so unsaved edits
        ' in a stsChanged object are replaced by the stored values.
        bRet = LoadFromDB(lKey)
        If bRet Then
            lVslvoyagePortID = -1
            lObjStatus = SysObjStatusConstants.stsNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '保存对象内容到数据库,如果对象状态为stsNew,则新增一个状态
    '如果对象状态为stsChanged,则更新一个记录,成功后,对象的状态设置为stsNormal
    Public Function SaveToDB() As Boolean
        On Error GoTo errproc
        Dim bSuccess As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.stsNew
                    strSQL = GetInsertSQL()
                    ' The new key replaces the -1 ID; 0 or below is treated as failure, so the
                    ' status stays stsNew and ErrorMessage reports it, while the ID keeps the
                    ' returned value.
                    lVslvoyagePortID = G_objService.DB_GetInsertID(strSQL, False)
                    If lVslvoyagePortID > 0 Then
                        lObjStatus = SysObjStatusConstants.stsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If

                Case SysObjStatusConstants.stsChanged
                    strSQL = GetUpdateSQL()
                    ' On a False result the status stays stsChanged, so the caller can call
                    ' SaveToDB again with the same edits.
                    bSuccess = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bSuccess Then
                        lObjStatus = SysObjStatusConstants.stsNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If

                Case SysObjStatusConstants.stsNormal
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '从数据库中删除一个单证
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo errproc
        Dim strSQL As String

        If lKey < 0 Then lKey = lVslvoyagePortID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From VslvoyagePort "
            ' The key is appended as digits, e.g. 42 yields "Where VslvoyagePortID= 42".
            strSQL = strSQL & "Where VslvoyagePortID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.stsInvalid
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
        ' This runs only after a successful delete. ClearData overwrites the stsInvalid set above
        ' with stsNew and ID -1, leaving a blank object that a later SaveToDB would insert.
        Call ClearData()
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '私有函数,从数据库中读数据到对象中
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo errproc
        Dim strSQL As String
        Dim tbTmp As Recordset   '定义一个临时的Recordset

        strSQL = "Select * From VslvoyagePort "
        strSQL = strSQL & "Where VslvoyagePortID = " & lKey

        ' When no row matches, the recordset is closed and False is returned; otherwise every
        ' field except the ID is overwritten from the row.
        tbTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If tbTmp.EOF Then
            LoadDataFromDB = False
            tbTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        With tbTmp
            strVessleNameE = G_objService.SB_MyTrim(.Fields("VessleNameE").Value)
            strVessleNameC = G_objService.SB_MyTrim(.Fields("VessleNameC").Value)
            strVoyage = G_objService.SB_MyTrim(.Fields("Voyage").Value)
            strIMOCode = G_objService.SB_MyTrim(.Fields("IMOCode").Value)
            strVessleCode = G_objService.SB_MyTrim(.Fields("VessleCode").Value)
            ' Date columns go through the service's DB_MyDate, while text columns go through
            ' SB_MyTrim.
            dtPortOpenDate = G_objService.DB_MyDate(.Fields("PortOpenDate").Value)
            dtPortCutDate = G_objService.DB_MyDate(.Fields("PortCutDate").Value)
            dtAnchorDate = G_objService.DB_MyDate(.Fields("AnchorDate").Value)
            dtETDDate = G_objService.DB_MyDate(.Fields("ETDDate").Value)
            dtATDDate = G_objService.DB_MyDate(.Fields("ATDDate").Value)
            strPortReginNo = G_objService.SB_MyTrim(.Fields("PortReginNo").Value)
            strPortReginName = G_objService.SB_MyTrim(.Fields("PortReginName").Value)
            strCarrierNo = G_objService.SB_MyTrim(.Fields("CarrierNo").Value)
            strCarrierCode = G_objService.SB_MyTrim(.Fields("CarrierCode").Value)
            strBKAgentName = G_objService.SB_MyTrim(.Fields("BKAgentName").Value)
            tbTmp.Close()
        End With
        Exit Function
errproc:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Close only a recordset that exists and is still open; the error may occur before the
        ' query result arrives or after the Close inside the With block.
        If Not tbTmp Is Nothing AndAlso tbTmp.State <> ObjectStateEnum.adStateClosed Then tbTmp.Close()
        LoadDataFromDB = False
    End Function

    '私有函数,返回一个SQL_Update语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslvoyagePort Set "
        ' Text values are put in single quotes after SB_FormatSQLString; the statement ends with "
        ' Where VslvoyagePortID=" and the current ID, so that ID must name the loaded row.
        strSQL = strSQL & "VessleNameE='" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "IMOCode='" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        ' Dates go in as quoted text in yyyy-MM-dd HH:mm:ss form with a 24-hour clock; the empty
        ' date becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "PortOpenDate='" & Format(dtPortOpenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortCutDate='" & Format(dtPortCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AnchorDate='" & Format(dtAnchorDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ETDDate='" & Format(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATDDate='" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortReginNo='" & G_objService.SB_FormatSQLString(strPortReginNo) & "',"
        strSQL = strSQL & "PortReginName='" & G_objService.SB_FormatSQLString(strPortReginName) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "CarrierCode='" & G_objService.SB_FormatSQLString(strCarrierCode) & "',"
        strSQL = strSQL & "BKAgentName='" & G_objService.SB_FormatSQLString(strBKAgentName) & "'"
        strSQL = strSQL & " Where VslvoyagePortID=" & lVslvoyagePortID
        GetUpdateSQL = strSQL
    End Function

    '私有函数,返回一个SQL_Insert语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The ID column is not in the list; SaveToDB gets the new key back from DB_GetInsertID.
        strSQL = "Insert Into VslvoyagePort ("
        strSQL = strSQL & "VessleNameE,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "IMOCode,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "PortOpenDate,"
        strSQL = strSQL & "PortCutDate,"
        strSQL = strSQL & "AnchorDate,"
        strSQL = strSQL & "ETDDate,"
        strSQL = strSQL & "ATDDate,"
        strSQL = strSQL & "PortReginNo,"
        strSQL = strSQL & "PortReginName,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "CarrierCode,"
        strSQL = strSQL & "BKAgentName"
        strSQL = strSQL & ") Values("
        ' Values follow the order of the column list above. A new field must be added at the same
        ' position in both lists, and also in GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & Format(dtPortOpenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtPortCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtAnchorDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortReginNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortReginName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBKAgentName) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清除对象的属性内容
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' After this reset the object is a new unsaved record, so the next SaveToDB inserts it.
        lObjStatus = SysObjStatusConstants.stsNew
        lVslvoyagePortID = -1
        strVessleNameE = ""
        strVessleNameC = ""
        strVoyage = ""
        strIMOCode = ""
        strVessleCode = ""
        ' CDate parses the literal to midnight of 1900-01-01, the placeholder for dates that are
        ' not set.
        dtPortOpenDate = CDate("1900-01-01")
        dtPortCutDate = CDate("1900-01-01")
        dtAnchorDate = CDate("1900-01-01")
        dtETDDate = CDate("1900-01-01")
        dtATDDate = CDate("1900-01-01")
        strPortReginNo = ""
        strPortReginName = ""
        strCarrierNo = ""
        strCarrierCode = ""
        strBKAgentName = ""
    End Sub

    '私有函数,设置对象的缺省值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '私有函数,改变对象状态
    Private Sub ChangeObjStatus()
        ' Only stsNormal turns into stsChanged. stsNew remains so the object is still inserted,
        ' stsChanged stays as it is, and stsInvalid stays so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.stsNew
            Case SysObjStatusConstants.stsChanged
            Case SysObjStatusConstants.stsNormal
                lObjStatus = SysObjStatusConstants.stsChanged
            Case SysObjStatusConstants.stsInvalid
        End Select
    End Sub

End Class
