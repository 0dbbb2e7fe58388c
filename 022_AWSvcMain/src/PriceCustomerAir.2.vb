' Holds one PriCustomerAir row in memory and moves it to and from the database through the
' SysServer given to SetService. A status field drives persistence. The constructor and ClearData
' start at StatusNew, and LoadFromDB sets StatusLoad. Any property setter that changes a value
' turns StatusLoad into StatusEdit through ChangeObjStatus. SaveToDB chooses insert or update from
' that status and returns it to StatusLoad, while CopyFromDB and ImportFromPrice both prepare a
' StatusNew object so the next save inserts a fresh row. Failures do not reach the caller as
' exceptions; the methods return False and leave text in ErrorMessage.
Imports CalvoBex

Public Class PriceCustomerAir
    Inherits SysBaseCargo

    '系统属性
    Private lObjStatus As SysConst.SysObjStatusConstants  '对象状态

    ''' <summary>
    ''' Set or appended on failure and never cleared on success, so it can still hold text from an
    ''' earlier failed call.
    ''' </summary>
    Private strErrorMsg As String       '错误信息

    ''' <summary>
    ''' Row key, where -1 means no row. LoadFromDB, CopyFromDB and Delete called without a key
    ''' return False while it is negative. GetUpdateSQL uses it in its WHERE clause, so it must name
    ''' the loaded or inserted row.
    ''' </summary>
    Private lPriCustAirID As Integer

    '主属性
    Private lPriceID As Integer
    Private lPriCustomerID As Integer
    Private strLoadingPortNo As String
    Private strDeliveryPortNo As String
    Private strCarrierNo As String
    Private strVoyageNote As String
    Private strPriCustAirNote As String

    '子属性
    Private cWeiMinCount As Decimal
    ''' <summary>
    ''' These weight-band fields, together with cWeiMinCount, are loaded, updated and inserted as a
    ''' set, and ImportFromPrice fills them from PriceAir.
    ''' </summary>
    Private cWeiLess45Count As Decimal
    Private cWeiLess100Count As Decimal
    Private cWeiLess300Count As Decimal
    Private cWeiLess500Count As Decimal
    Private cWeiLess1000Count As Decimal
    Private cWeiLess2000Count As Decimal
    Private cWeiMore2000Count As Decimal

    '对象初始化
    Private Sub Class_Initialize_Renamed()
        SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '设置Server
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' A server that is not connected is rejected and G_objService is left as it was. Every
        ' database method here reads G_objService, so this must succeed before loading, saving,
        ' deleting or importing.
        If objSvc.DB_IsConnect = False Then Return False

        G_objService = objSvc
        Return True
    End Function

    '对象属性
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' This setter skips ChangeObjStatus, so a caller can force, for example, StatusEdit to
            ' make SaveToDB issue an UPDATE without changing any field.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '主属性
    Public Property PriCustAirID() As Integer
        Get
            Return lPriCustAirID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this one does not call ChangeObjStatus, yet it changes
            ' which row GetUpdateSQL and a keyless Delete act on.
            lPriCustAirID = Value
        End Set
    End Property

    Public Property PriceID() As Integer
        Get
            Return lPriceID
        End Get
        Set(ByVal Value As Integer)
            ' Setters return early on an equal value, so assigning the same value keeps StatusLoad
            ' and the next SaveToDB writes nothing.
            If lPriceID = Value Then Return
            lPriceID = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PriCustomerID() As Integer
        Get
            Return lPriCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lPriCustomerID = Value Then Return
            lPriCustomerID = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo = Value Then Return
            strLoadingPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo = Value Then Return
            strDeliveryPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo = Value Then Return
            strCarrierNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VoyageNote() As String
        Get
            Return strVoyageNote
        End Get
        Set(ByVal Value As String)
            If strVoyageNote = Value Then Return
            strVoyageNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PriCustAirNote() As String
        Get
            Return strPriCustAirNote
        End Get
        Set(ByVal Value As String)
            If strPriCustAirNote = Value Then Return
            strPriCustAirNote = Value
            ChangeObjStatus()
        End Set
    End Property

    '子属性
    Public Property WeiMinCount() As Decimal
        Get
            Return cWeiMinCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMinCount = Value Then Return
            cWeiMinCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess45Count() As Decimal
        Get
            Return cWeiLess45Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess45Count = Value Then Return
            cWeiLess45Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess100Count() As Decimal
        Get
            Return cWeiLess100Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess100Count = Value Then Return
            cWeiLess100Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess300Count() As Decimal
        Get
            Return cWeiLess300Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess300Count = Value Then Return
            cWeiLess300Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess500Count() As Decimal
        Get
            Return cWeiLess500Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess500Count = Value Then Return
            cWeiLess500Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess1000Count() As Decimal
        Get
            Return cWeiLess1000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess1000Count = Value Then Return
            cWeiLess1000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess2000Count() As Decimal
        Get
            Return cWeiLess2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess2000Count = Value Then Return
            cWeiLess2000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiMore2000Count() As Decimal
        Get
            Return cWeiMore2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore2000Count = Value Then Return
            cWeiMore2000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads one row by key into the fields. A key of -1 means use the current PriCustAirID, and if
    ''' that is also negative the call returns False without touching the fields or ErrorMessage. A
    ''' key of 0 is passed through to the query.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If (lKey < 0) Then lKey = lPriCustAirID
        If (lKey < 0) Then Return False

        Dim bReturn As Boolean = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                '加载数据成功
                lPriCustAirID = lKey
                bReturn = True
            Else
                ' No matching row or a read error jumps to L1, which wipes the data already held,
                ' so a failed reload of a loaded object leaves it empty at StatusNew.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success, marking the fields as matching the stored row so later setter
        ' changes are detected.
        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
        Return bReturn

L1:
        ClearData()
        ' ErrorToString() with no argument gives the description of the current run-time error, if
        ' one was raised, after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy by setting PriCustAirID to -1 and the status to
    ''' StatusNew, so the next SaveToDB inserts a new row with the same values. Example: with row 7
    ''' loaded and unchanged, CopyFromDB(7) skips the read, and a following SaveToDB inserts the
    ''' copy and stores its new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If (lKey < 0) Then lKey = lPriCustAirID
        If (lKey < 0) Then Return False

        '根据输入参数加载数据
        If (lKey = lPriCustAirID And lObjStatus = SysConst.SysObjStatusConstants.StatusLoad) Then
            ' The same row is already loaded and unchanged, so no database read is needed.
            lPriCustAirID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        End If

        If LoadFromDB(lKey) = True Then
            lPriCustAirID = -1
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes the fields according to lObjStatus and leaves the object at StatusLoad on success, so
    ''' two calls in a row write only once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bReturn As Boolean

        If G_objService.DB_IsConnect = True Then

            '保存数据
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.StatusNew
                    strSQL = GetInsertSQL()
                    ' The returned key is stored before it is checked, so after a failed insert
                    ' PriCustAirID holds that non-positive value and the status stays StatusNew.
                    lPriCustAirID = G_objService.DB_GetInsertID(strSQL, False)

                    If lPriCustAirID > 0 Then
                        '新增数据成功
                        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.StatusEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        '更新数据成功
                        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the load or the last save, so success is reported
                ' without touching the database.
                Case SysConst.SysObjStatusConstants.StatusLoad
                    bReturn = True
                ' StatusNull and any other status end here as an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bReturn
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with PriCustAirID when none is given, then clears
    ''' every field even if the key named another row. Example: with row 12 loaded, Delete(30)
    ''' removes row 30 and leaves this object empty at StatusNew with key -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If (lKey < 0) Then lKey = lPriCustAirID
        ' Unlike the database failures below, a missing key replaces ErrorMessage instead of
        ' appending to it.
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Dim bReturn As Boolean
        Dim strSQL As String

        bReturn = False

        If G_objService.DB_IsConnect = True Then
            '保存数据
            strSQL = "Delete From PriCustomerAir Where PriCustAirID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '删除数据成功
                lObjStatus = SysConst.SysObjStatusConstants.StatusNew
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Delete = bReturn
        Return Delete

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '加载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Runs SELECT * by key and copies each column through the server's SB_MyVal or SB_MyTrim
        ' helpers. It returns False with no message of its own when no row matches, and the
        ' recordset is closed on each path.
        On Error GoTo L0

        Dim rdData As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From PriCustomerAir Where PriCustAirID = " & lKey
        rdData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rdData.EOF = True Then
            LoadDataFromDB = False
            rdData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lPriceID = G_objService.SB_MyVal(rdData.Fields("PriceID").Value)
        lPriCustomerID = G_objService.SB_MyVal(rdData.Fields("PriCustomerID").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(rdData.Fields("LoadingPortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rdData.Fields("DeliveryPortNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rdData.Fields("CarrierNo").Value)
        strVoyageNote = G_objService.SB_MyTrim(rdData.Fields("VoyageNote").Value)
        strPriCustAirNote = G_objService.SB_MyTrim(rdData.Fields("PriCustAirNote").Value)
        cWeiMinCount = G_objService.SB_MyVal(rdData.Fields("WeiMinCount").Value)
        cWeiLess45Count = G_objService.SB_MyVal(rdData.Fields("WeiLess45Count").Value)
        cWeiLess100Count = G_objService.SB_MyVal(rdData.Fields("WeiLess100Count").Value)
        cWeiLess300Count = G_objService.SB_MyVal(rdData.Fields("WeiLess300Count").Value)
        cWeiLess500Count = G_objService.SB_MyVal(rdData.Fields("WeiLess500Count").Value)
        cWeiLess1000Count = G_objService.SB_MyVal(rdData.Fields("WeiLess1000Count").Value)
        cWeiLess2000Count = G_objService.SB_MyVal(rdData.Fields("WeiLess2000Count").Value)
        cWeiMore2000Count = G_objService.SB_MyVal(rdData.Fields("WeiMore2000Count").Value)
        rdData.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it exists and is not already closed, so the handler does
        ' not raise a second error on Close.
        If Not rdData Is Nothing AndAlso rdData.State <> ADODB.ObjectStateEnum.adStateClosed Then rdData.Close()
        LoadDataFromDB = False

    End Function

    '获取更新语句
    Private Function GetUpdateSQL() As String

        ' Builds the UPDATE from the current fields. Strings go through SB_FormatSQLString inside
        ' single quotes, numbers are appended as text, and the WHERE clause uses lPriCustAirID.
        Dim strSQL As String

        strSQL = "Update PriCustomerAir Set "
        strSQL = strSQL & "PriceID=" & lPriceID & ","
        strSQL = strSQL & "PriCustomerID=" & lPriCustomerID & ","
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "VoyageNote='" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "PriCustAirNote='" & G_objService.SB_FormatSQLString(strPriCustAirNote) & "',"
        strSQL = strSQL & "WeiMinCount=" & cWeiMinCount & ","
        strSQL = strSQL & "WeiLess45Count=" & cWeiLess45Count & ","
        strSQL = strSQL & "WeiLess100Count=" & cWeiLess100Count & ","
        strSQL = strSQL & "WeiLess300Count=" & cWeiLess300Count & ","
        strSQL = strSQL & "WeiLess500Count=" & cWeiLess500Count & ","
        strSQL = strSQL & "WeiLess1000Count=" & cWeiLess1000Count & ","
        strSQL = strSQL & "WeiLess2000Count=" & cWeiLess2000Count & ","
        strSQL = strSQL & "WeiMore2000Count=" & cWeiMore2000Count & ""
        strSQL = strSQL & " Where PriCustAirID=" & lPriCustAirID
        GetUpdateSQL = strSQL

    End Function

    '获取新增语句
    Private Function GetInsertSQL() As String

        ' The column list and the Values list must stay in the same order, so a new column needs
        ' an entry in both. PriCustAirID is left out because SaveToDB takes the new key from
        ' DB_GetInsertID.
        Dim strSQL As String

        strSQL = "Insert Into PriCustomerAir ("
        strSQL = strSQL & "PriceID,"
        strSQL = strSQL & "PriCustomerID,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "VoyageNote,"
        strSQL = strSQL & "PriCustAirNote,"
        strSQL = strSQL & "WeiMinCount,"
        strSQL = strSQL & "WeiLess45Count,"
        strSQL = strSQL & "WeiLess100Count,"
        strSQL = strSQL & "WeiLess300Count,"
        strSQL = strSQL & "WeiLess500Count,"
        strSQL = strSQL & "WeiLess1000Count,"
        strSQL = strSQL & "WeiLess2000Count,"
        strSQL = strSQL & "WeiMore2000Count"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriceID & ","
        strSQL = strSQL & lPriCustomerID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriCustAirNote) & "',"
        strSQL = strSQL & cWeiMinCount & ","
        strSQL = strSQL & cWeiLess45Count & ","
        strSQL = strSQL & cWeiLess100Count & ","
        strSQL = strSQL & cWeiLess300Count & ","
        strSQL = strSQL & cWeiLess500Count & ","
        strSQL = strSQL & cWeiLess1000Count & ","
        strSQL = strSQL & cWeiLess2000Count & ","
        strSQL = strSQL & cWeiMore2000Count & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    '清空对象数据
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Resets the object to StatusNew, sets both keys and both IDs to -1, sets the strings to
        ' empty and the weight bands to 0. The constructor, the failure path of LoadFromDB and the
        ' end of Delete all call it.
        lObjStatus = SysConst.SysObjStatusConstants.StatusNew
        lPriCustAirID = -1
        lPriceID = -1
        lPriCustomerID = -1
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        strCarrierNo = ""
        strVoyageNote = ""
        strPriCustAirNote = ""
        cWeiMinCount = 0
        cWeiLess45Count = 0
        cWeiLess100Count = 0
        cWeiLess300Count = 0
        cWeiLess500Count = 0
        cWeiLess1000Count = 0
        cWeiLess2000Count = 0
        cWeiMore2000Count = 0
    End Sub

    '设置新增对象缺省值
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '检测对象状态
    Private Sub ChangeObjStatus()
        ' Only StatusLoad changes, becoming StatusEdit. StatusNew stays so an unsaved object still
        ' inserts, and StatusEdit and StatusNull keep their value.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.StatusLoad
                lObjStatus = SysConst.SysObjStatusConstants.StatusEdit
            Case SysConst.SysObjStatusConstants.StatusNew
            Case SysConst.SysObjStatusConstants.StatusNull
            Case SysConst.SysObjStatusConstants.StatusEdit
        End Select

    End Sub

    ''' <summary>
    ''' Fills a new object from a price port record and inserts it at once. It loads PricePort by
    ''' PriPortID, then PriceMain by the port's PriceID, then PriceAir by the main record's
    ''' PriAirID, and copies their values into the fields. Example: port 5 with PriceID 20, whose
    ''' main record has PriAirID 9, gives a row with PriceID 20 and PriceAir 9's weight bands.
    ''' </summary>
    Public Function ImportFromPrice(ByVal PriPortID As Integer) As Boolean
        Dim bReturn As Boolean
        Dim objMain As PriceMain
        Dim objAir As PriceAir
        Dim objPort As PricePort
        objMain = New PriceMain
        objAir = New PriceAir
        objPort = New PricePort
        bReturn = False
        objMain.SetService(G_objService)
        objAir.SetService(G_objService)
        objPort.SetService(G_objService)

        ' Requires StatusNew because the save at the end must insert; this is checked only after
        ' the helpers are created and given the server.
        If lObjStatus <> SysConst.SysObjStatusConstants.StatusNew Then strErrorMsg = "当前状态必须为新增!" : Return bReturn
        ' If the port row cannot be loaded, the method returns False without setting ErrorMessage
        ' here.
        If objPort.LoadFromDB(PriPortID) Then
            If objMain.LoadFromDB(objPort.PriceID) = False Then strErrorMsg = "加载数据错误!" : Return bReturn
            If objAir.LoadFromDB(objMain.PriAirID) = False Then strErrorMsg = "加载数据错误!" : Return bReturn
            ' The fields are written directly rather than through the setters, and the status
            ' stays StatusNew. PriCustomerID, VoyageNote and PriCustAirNote are not copied, so
            ' they keep whatever the caller set beforehand.
            lPriceID = objMain.PriceID
            strLoadingPortNo = objMain.LoadingPortNo
            strCarrierNo = objMain.CarrierNo
            strDeliveryPortNo = objPort.DeliveryPortNo
            cWeiMinCount = objAir.WeiMinCount
            cWeiLess45Count = objAir.WeiLess45Count
            cWeiLess100Count = objAir.WeiLess100Count
            cWeiLess300Count = objAir.WeiLess300Count
            cWeiLess500Count = objAir.WeiLess500Count
            cWeiLess1000Count = objAir.WeiLess1000Count
            cWeiLess2000Count = objAir.WeiLess2000Count
            cWeiMore2000Count = objAir.WeiMore2000Count
            ' The result is the insert's outcome, and on failure ErrorMessage carries SaveToDB's
            ' text.
            bReturn = SaveToDB()
        End If
        Return bReturn
    End Function
End Class
