' Holds one row of the ObjHumidity table and moves it to and from the database through the shared
' G_objService connection. The row records a house's indoor and outdoor temperature and humidity,
' weather text and warning values at one collection time. A status field drives saving: new or
' cleared objects are Empty, LoadFromDB marks them Loaded, and any real property change on a
' Loaded object marks it Modified. SaveToDB then picks INSERT, UPDATE or nothing from that status.
' Call SetService with a connected service before loading, saving or deleting, since those methods
' read G_objService. Failures return False and append text to ErrorMessage.
Option Explicit On
Imports CalvoBex

Public Class ObjHumidity
    Inherits SysBaseCargo

    ''' <summary>
    ''' Tracks the object's save state. SaveToDB reads it to choose between insert and update, and
    ''' ChangeObjStatus moves it from Loaded to Modified.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Collects failure text. No method here clears it, so later errors are appended after earlier
    ''' ones.
    ''' </summary>
    Dim strErrorMsg As String '错误信息
    ''' <summary>
    ''' Key assigned by the database; -1 means the object has no row yet. The load, copy and delete
    ''' methods fall back to it when they are called without a key.
    ''' </summary>
    Dim lObjHumidityID As Integer '对象实例编号(自增型)
    Dim strObjectNo As String '对象类型
    Dim lHouseNo As Integer '舍号
    Dim dtCollectionDate As Date '采集时间
    Dim cInTemperature As Decimal '内温度
    Dim cOutTemperature As Decimal '外温度
    Dim cInHumidity As Decimal '内湿度
    Dim cOutHumidity As Decimal '外湿度
    Dim cMeanTemperat As Decimal '平均温度
    Dim strTianQi As String '天气
    Dim cWenduYJ As Decimal '温度预警
    Dim cShiduYJ As Decimal '湿度预警
    Dim cQWenduYJ As Decimal '前温度预警
    Dim cQShiduYJ As Decimal '前湿度预警
    Dim cMeanTemperatYJ As Decimal '平均温度预警

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Replaces G_objService only when the given service reports a live connection. On False the
    ''' previous service stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus. For example, setting Loaded
            ' makes the next SaveToDB write nothing.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    '对象实例编号(自增型)
    Public Property ObjHumidityID() As Integer
        Get
            ObjHumidityID = lObjHumidityID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data properties, changing the ID neither compares values nor marks the
            ' object Modified. GetUpdateSQL uses this value as its WHERE key.
            lObjHumidityID = Value
        End Set
    End Property
    '对象类型
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' Every data property follows this pattern. Assigning an unchanged value returns
            ' early, so it does not mark a Loaded object Modified; a real change calls
            ' ChangeObjStatus.
            If strObjectNo = Value Then Exit Property
            strObjectNo = Value
            ChangeObjStatus()
        End Set
    End Property
    '舍号
    Public Property HouseNo() As Integer
        Get
            HouseNo = lHouseNo
        End Get
        Set(ByVal Value As Integer)
            If lHouseNo = Value Then Exit Property
            lHouseNo = Value
            ChangeObjStatus()
        End Set
    End Property
    '采集时间
    Public Property CollectionDate() As Date
        Get
            CollectionDate = dtCollectionDate
        End Get
        Set(ByVal Value As Date)
            If dtCollectionDate = Value Then Exit Property
            dtCollectionDate = Value
            ChangeObjStatus()
        End Set
    End Property
    '内温度
    Public Property InTemperature() As Decimal
        Get
            InTemperature = cInTemperature
        End Get
        Set(ByVal Value As Decimal)
            If cInTemperature = Value Then Exit Property
            cInTemperature = Value
            ChangeObjStatus()
        End Set
    End Property
    '外温度
    Public Property OutTemperature() As Decimal
        Get
            OutTemperature = cOutTemperature
        End Get
        Set(ByVal Value As Decimal)
            If cOutTemperature = Value Then Exit Property
            cOutTemperature = Value
            ChangeObjStatus()
        End Set
    End Property
    '内湿度
    Public Property InHumidity() As Decimal
        Get
            InHumidity = cInHumidity
        End Get
        Set(ByVal Value As Decimal)
            If cInHumidity = Value Then Exit Property
            cInHumidity = Value
            ChangeObjStatus()
        End Set
    End Property
    '外湿度
    Public Property OutHumidity() As Decimal
        Get
            OutHumidity = cOutHumidity
        End Get
        Set(ByVal Value As Decimal)
            If cOutHumidity = Value Then Exit Property
            cOutHumidity = Value
            ChangeObjStatus()
        End Set
    End Property
    '平均温度
    Public Property MeanTemperat() As Decimal
        Get
            MeanTemperat = cMeanTemperat
        End Get
        Set(ByVal Value As Decimal)
            If cMeanTemperat = Value Then Exit Property
            cMeanTemperat = Value
            ChangeObjStatus()
        End Set
    End Property
    '天气
    Public Property TianQi() As String
        Get
            TianQi = strTianQi
        End Get
        Set(ByVal Value As String)
            If strTianQi = Value Then Exit Property
            strTianQi = Value
            ChangeObjStatus()
        End Set
    End Property
    '温度预警
    Public Property WenduYJ() As Decimal
        Get
            WenduYJ = cWenduYJ
        End Get
        Set(ByVal Value As Decimal)
            If cWenduYJ = Value Then Exit Property
            cWenduYJ = Value
            ChangeObjStatus()
        End Set
    End Property
    '湿度预警
    Public Property ShiduYJ() As Decimal
        Get
            ShiduYJ = cShiduYJ
        End Get
        Set(ByVal Value As Decimal)
            If cShiduYJ = Value Then Exit Property
            cShiduYJ = Value
            ChangeObjStatus()
        End Set
    End Property
    '前温度预警
    Public Property QWenduYJ() As Decimal
        Get
            QWenduYJ = cQWenduYJ
        End Get
        Set(ByVal Value As Decimal)
            If cQWenduYJ = Value Then Exit Property
            cQWenduYJ = Value
            ChangeObjStatus()
        End Set
    End Property
    '前湿度预警
    Public Property QShiduYJ() As Decimal
        Get
            QShiduYJ = cQShiduYJ
        End Get
        Set(ByVal Value As Decimal)
            If cQShiduYJ = Value Then Exit Property
            cQShiduYJ = Value
            ChangeObjStatus()
        End Set
    End Property
    '平均温度预警
    Public Property MeanTemperatYJ() As Decimal
        Get
            MeanTemperatYJ = cMeanTemperatYJ
        End Get
        Set(ByVal Value As Decimal)
            If cMeanTemperatYJ = Value Then Exit Property
            cMeanTemperatYJ = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' lKey defaults to -1, which means reload the current ID. If both values are negative, the
        ' function returns False without touching the fields or ErrorMessage.
        If lKey < 0 Then lKey = lObjHumidityID
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect() = True Then
            If LoadDataFromDB(lKey) = True Then
                lObjHumidityID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' LoadDataFromDB writes the fields directly, so the status is set here rather than through
        ' ChangeObjStatus. A Loaded object then saves as a no-op until a property changes.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
L1:     '错误处理
        ' Any failure, including a missing row, clears every field and resets the object to Empty
        ' with ID -1, so the previous contents are lost.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lObjHumidityID
        If lKey < 0 Then Exit Function
        ' The same loaded row is turned into an unsaved copy by dropping the ID to -1 and marking
        ' it Empty. SaveToDB inserts a new row for an Empty record and takes the ID the database
        ' returns.
        If lKey = lObjHumidityID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded Then
            lObjHumidityID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty
            CopyFromDB = True
        Else
            ' A Modified object with the same key fails the Loaded test above and is reloaded
            ' here. Its unsaved edits are replaced by the stored row before the copy is made.
            If LoadFromDB(lKey) = True Then
                lObjHumidityID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusEmpty
                Dim strSQL1 As String = GetInsertSQL()
                ' The returned ID is stored before it is checked. A failed insert therefore leaves
                ' that non-positive value in place of -1, and the status stays Empty.
                lObjHumidityID = G_objService.DB_GetInsertID(strSQL1, False)
                If lObjHumidityID > 0 Then
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case SysConst.SysObjStatusConstants.SysObjStatusModified
                Dim strSQL1 As String = GetUpdateSQL()
                ' When DB_ExecUpdateSQL returns False, the status stays Modified, so calling
                ' SaveToDB again retries the same update.
                If G_objService.DB_ExecUpdateSQL(strSQL1, False) = True Then
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                SaveToDB = True
            ' Any other status, such as New, is refused, so an object must be Empty, Modified or
            ' Loaded to save.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        Exit Function
L1:     '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lObjHumidityID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() = True Then
            Dim strSQL1 As String
            ' Deletes by lKey, which may differ from this object's own ID. After a successful
            ' delete, ClearData below still wipes this object either way.
            strSQL1 = "Delete From ObjHumidity Where ObjHumidityID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL1, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty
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
        ClearData()
        Exit Function
L1:     '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim ds1 As ADODB.Recordset = Nothing
        ' The key is an Integer concatenated into the query, so the condition is always a numeric
        ' literal. Only the recordset's current (first) row is read.
        ds1 = G_objService.DB_ExecSelectSQL("Select * From ObjHumidity Where ObjHumidityID = " & lKey, False)
        ' An empty result returns False without changing any field; LoadFromDB then clears the
        ' object.
        If ds1.EOF = True Then
            LoadDataFromDB = False
            ds1.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Fields are assigned directly instead of through the properties, so loading does not
        ' trigger ChangeObjStatus.
        lObjHumidityID = G_objService.SB_MyVal(ds1.Fields("ObjHumidityID").Value)
        strObjectNo = G_objService.SB_MyTrim(ds1.Fields("ObjectNo").Value)
        lHouseNo = G_objService.SB_MyVal(ds1.Fields("HouseNo").Value)
        dtCollectionDate = G_objService.DB_MyDate(ds1.Fields("CollectionDate").Value)
        cInTemperature = G_objService.SB_MyVal(ds1.Fields("InTemperature").Value)
        cOutTemperature = G_objService.SB_MyVal(ds1.Fields("OutTemperature").Value)
        cInHumidity = G_objService.SB_MyVal(ds1.Fields("InHumidity").Value)
        cOutHumidity = G_objService.SB_MyVal(ds1.Fields("OutHumidity").Value)
        cMeanTemperat = G_objService.SB_MyVal(ds1.Fields("MeanTemperat").Value)
        strTianQi = G_objService.SB_MyTrim(ds1.Fields("TianQi").Value)
        cWenduYJ = G_objService.SB_MyVal(ds1.Fields("WenduYJ").Value)
        cShiduYJ = G_objService.SB_MyVal(ds1.Fields("ShiduYJ").Value)
        cQWenduYJ = G_objService.SB_MyVal(ds1.Fields("QWenduYJ").Value)
        cQShiduYJ = G_objService.SB_MyVal(ds1.Fields("QShiduYJ").Value)
        cMeanTemperatYJ = G_objService.SB_MyVal(ds1.Fields("MeanTemperatYJ").Value)
        ds1.Close()
        Exit Function
L0:     '错误处理
        If Not ds1 Is Nothing Then
            ' State is a bit mask. The recordset is closed only when its open bit is set, so the
            ' handler does not call Close on a recordset that never opened.
            If (ds1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then ds1.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds the UPDATE for the row named by lObjHumidityID. Text fields pass through
    ''' SB_FormatSQLString inside single quotes, the date is written quoted as yyyy-MM-dd HH:mm:ss,
    ''' and numbers are inlined unquoted.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL1 As String
        strSQL1 = "Update ObjHumidity Set "
        strSQL1 = strSQL1 & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL1 = strSQL1 & "HouseNo=" & lHouseNo & ","
        ' HH is the 24-hour clock, so a reading at 8:05:09 pm is written with the time part
        ' 20:05:09.
        strSQL1 = strSQL1 & "CollectionDate='" & Format(dtCollectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & "InTemperature=" & cInTemperature & ","
        strSQL1 = strSQL1 & "OutTemperature=" & cOutTemperature & ","
        strSQL1 = strSQL1 & "InHumidity=" & cInHumidity & ","
        strSQL1 = strSQL1 & "OutHumidity=" & cOutHumidity & ","
        strSQL1 = strSQL1 & "MeanTemperat=" & cMeanTemperat & ","
        strSQL1 = strSQL1 & "TianQi='" & G_objService.SB_FormatSQLString(strTianQi) & "',"
        strSQL1 = strSQL1 & "WenduYJ=" & cWenduYJ & ","
        strSQL1 = strSQL1 & "ShiduYJ=" & cShiduYJ & ","
        strSQL1 = strSQL1 & "QWenduYJ=" & cQWenduYJ & ","
        strSQL1 = strSQL1 & "QShiduYJ=" & cQShiduYJ & ","
        ' The last column has no trailing comma, so adding a column after it means adding a comma
        ' here.
        strSQL1 = strSQL1 & "MeanTemperatYJ=" & cMeanTemperatYJ & ""
        strSQL1 = strSQL1 & " Where ObjHumidityID=" & lObjHumidityID
        GetUpdateSQL = strSQL1
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. ObjHumidityID is left out so
    ''' the database assigns it, and SaveToDB reads it back through DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL1 As String
        strSQL1 = "Insert Into ObjHumidity ("
        strSQL1 = strSQL1 & "ObjectNo,"
        strSQL1 = strSQL1 & "HouseNo,"
        strSQL1 = strSQL1 & "CollectionDate,"
        strSQL1 = strSQL1 & "InTemperature,"
        strSQL1 = strSQL1 & "OutTemperature,"
        strSQL1 = strSQL1 & "InHumidity,"
        strSQL1 = strSQL1 & "OutHumidity,"
        strSQL1 = strSQL1 & "MeanTemperat,"
        strSQL1 = strSQL1 & "TianQi,"
        strSQL1 = strSQL1 & "WenduYJ,"
        strSQL1 = strSQL1 & "ShiduYJ,"
        strSQL1 = strSQL1 & "QWenduYJ,"
        strSQL1 = strSQL1 & "QShiduYJ,"
        strSQL1 = strSQL1 & "MeanTemperatYJ"
        strSQL1 = strSQL1 & ") Values("
        ' Values are appended in exactly the order of the column names above; text fields are
        ' quoted and escaped the same way as in GetUpdateSQL.
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL1 = strSQL1 & lHouseNo & ","
        strSQL1 = strSQL1 & "'" & Format(dtCollectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL1 = strSQL1 & cInTemperature & ","
        strSQL1 = strSQL1 & cOutTemperature & ","
        strSQL1 = strSQL1 & cInHumidity & ","
        strSQL1 = strSQL1 & cOutHumidity & ","
        strSQL1 = strSQL1 & cMeanTemperat & ","
        strSQL1 = strSQL1 & "'" & G_objService.SB_FormatSQLString(strTianQi) & "',"
        strSQL1 = strSQL1 & cWenduYJ & ","
        strSQL1 = strSQL1 & cShiduYJ & ","
        strSQL1 = strSQL1 & cQWenduYJ & ","
        strSQL1 = strSQL1 & cQShiduYJ & ","
        strSQL1 = strSQL1 & cMeanTemperatYJ & ""
        strSQL1 = strSQL1 & ")"
        GetInsertSQL = strSQL1
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets every field to its empty value and the status to Empty with ID -1, so the next
        ' SaveToDB inserts a new row.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusEmpty
        lObjHumidityID = -1
        strObjectNo = ""
        lHouseNo = 0
        ' The string is converted to a Date on assignment and serves as the cleared value. An
        ' INSERT writes it if the collection time is never set.
        dtCollectionDate = "1900-01-01"
        cInTemperature = 0
        cOutTemperature = 0
        cInHumidity = 0
        cOutHumidity = 0
        cMeanTemperat = 0
        strTianQi = ""
        cWenduYJ = 0
        cShiduYJ = 0
        cQWenduYJ = 0
        cQShiduYJ = 0
        cMeanTemperatYJ = 0
    End Sub

    Private Sub SetDefaultNew()
        ' Called from the constructor, so every new object starts Empty with ID -1.
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only Loaded moves to Modified. Empty must stay Empty so that an edited new record is
        ' still inserted, and Modified and New are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusEmpty
            Case SysConst.SysObjStatusConstants.SysObjStatusModified
            Case SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModified
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
        End Select
    End Sub

End Class
