Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Holds one airline air-freight rate row in memory and moves it to and from the TsMBLAirPri table
''' through the shared G_objService connection. SetService must succeed before any database call,
''' because every load, save and delete goes through G_objService. A status field drives saving.
''' Loading marks the object loaded, and any setter that really changes a value marks it changed. A
''' copy or a clear marks it new. SaveToDB then chooses an insert, an update or no write from that
''' status, and builds the SQL from the backing fields.
''' </summary>
Public Class TsMBLAirPri
    Inherits CalvoBex.SysBaseCargo
    ' 请注意类名必须和文件名称一致!      
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text is appended rather than replaced, and nothing in this class resets it, so
    ''' messages from earlier failed calls stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row in TsMBLAirPri. After ClearData it is 0, and after a copy from another row it
    ''' is -1. Because 0 is not negative, a keyless LoadFromDB or Delete on a cleared object targets
    ''' key 0.
    ''' </summary>
    Private lMBLAirPriIndex As Integer

    '====================================
    ' 属性列表：
    ' Index Name Length DataType Remark
    ' 1 FeeGroupCode 3 String 
    ' 2 LinerNo 6 String 
    ' 3 LoadingPortNo 5 String 
    ' 4 DischargePortNo 5 String 
    ' 5 DeliveryPortNo 5 String 
    ' 6 WeiMinCount 15 Decimal 
    ' 7 WeiLess45Count 15 Decimal 
    ' 8 WeiLess100Count 15 Decimal 
    ' 9 WeiLess300Count 15 Decimal 
    ' 10 WeiLess500Count 15 Decimal 
    ' 11 WeiLess1000Count 15 Decimal 
    ' 12 WeiLess2000Count 15 Decimal 
    ' 13 WeiMore2000Count 15 Decimal 
    ' 14 MBLAirPriNote 250 String 
    Private strFeeGroupCode As String
    Private strLinerNo As String
    Private strLoadingPortNo As String
    Private strDischargePortNo As String
    Private strDeliveryPortNo As String
    ''' <summary>
    ''' Not in the attribute list above, but read, inserted and updated like the other ports, and
    ''' defaulted from DeliveryPortNo in SetSystemDefault.
    ''' </summary>
    Private strAllDelPortNos As String
    ''' <summary>
    ''' The eight rate brackets are written into SQL unquoted, through VB's implicit
    ''' Decimal-to-string conversion.
    ''' </summary>
    Private cWeiMinCount As Decimal
    Private cWeiLess45Count As Decimal
    Private cWeiLess100Count As Decimal
    Private cWeiLess300Count As Decimal
    Private cWeiLess500Count As Decimal
    Private cWeiLess1000Count As Decimal
    Private cWeiLess2000Count As Decimal
    Private cWeiMore2000Count As Decimal
    Private strMBLAirPriNote As String

    Public Sub New()
        ' Starts every instance blank with status OBJ_NEW and index 0, so strings are "" rather
        ' than Nothing before SetSystemDefault reads their length.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Without a live connection the service is not stored and the defaults are not applied, so
        ' later database calls have no G_objService to use.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
            ' Defaults are applied only here. A later ClearData, for example from a failed load, a
            ' delete or setting ObjStatus to OBJ_NEW, blanks them and does not restore them.
            SetSystemDefault()
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The value is stored after ChangeObjStatus runs, so the object ends in the status
            ' set. Setting OBJ_LOADED on a new object stores LOADED.
            If lObjStatus = Value Then
                Exit Property
            End If
            ChangeObjStatus()
            lObjStatus = Value
            ' Setting OBJ_NEW wipes every field and sets the index to 0 through ClearData, so it
            ' discards the data rather than preparing a copy. CopyFromDB sets the status field
            ' directly for that reason.
            If lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW Then
                SetDefaultNew()
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public ReadOnly Property MBLAirPriIndex() As Integer
        Get
            MBLAirPriIndex = lMBLAirPriIndex
        End Get
    End Property

    Public Property FeeGroupCode() As String
        Get
            FeeGroupCode = strFeeGroupCode
        End Get
        Set(ByVal Value As String)
            ' Assigning the value a property already holds returns early, so it does not mark a
            ' loaded object as changed. For strings, VB treats Nothing and "" as equal here.
            If strFeeGroupCode = Value Then
                Exit Property
            End If
            strFeeGroupCode = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo = Value Then
                Exit Property
            End If
            strLinerNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo = Value Then
                Exit Property
            End If
            strLoadingPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo = Value Then
                Exit Property
            End If
            strDischargePortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo = Value Then
                Exit Property
            End If
            strDeliveryPortNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiMinCount() As Decimal
        Get
            WeiMinCount = cWeiMinCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMinCount = Value Then
                Exit Property
            End If
            cWeiMinCount = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess45Count() As Decimal
        Get
            WeiLess45Count = cWeiLess45Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess45Count = Value Then
                Exit Property
            End If
            cWeiLess45Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess100Count() As Decimal
        Get
            WeiLess100Count = cWeiLess100Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess100Count = Value Then
                Exit Property
            End If
            cWeiLess100Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess300Count() As Decimal
        Get
            WeiLess300Count = cWeiLess300Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess300Count = Value Then
                Exit Property
            End If
            cWeiLess300Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess500Count() As Decimal
        Get
            WeiLess500Count = cWeiLess500Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess500Count = Value Then
                Exit Property
            End If
            cWeiLess500Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess1000Count() As Decimal
        Get
            WeiLess1000Count = cWeiLess1000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess1000Count = Value Then
                Exit Property
            End If
            cWeiLess1000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiLess2000Count() As Decimal
        Get
            WeiLess2000Count = cWeiLess2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess2000Count = Value Then
                Exit Property
            End If
            cWeiLess2000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WeiMore2000Count() As Decimal
        Get
            WeiMore2000Count = cWeiMore2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore2000Count = Value Then
                Exit Property
            End If
            cWeiMore2000Count = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MBLAirPriNote() As String
        Get
            MBLAirPriNote = strMBLAirPriNote
        End Get
        Set(ByVal Value As String)
            If strMBLAirPriNote = Value Then
                Exit Property
            End If
            strMBLAirPriNote = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property AllDelPortNos() As String
        Get
            Return strAllDelPortNos
        End Get
        Set(ByVal value As String)
            If strAllDelPortNos = value Then
                Exit Property
            End If
            strAllDelPortNos = value
            ChangeObjStatus()
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' With no argument the current index is used. The function exits, returning False and
        ' leaving the error message unchanged, only when both that argument and the index are
        ' negative, which after CopyFromDB means -1.
        If lKey < 0 Then
            lKey = lMBLAirPriIndex
        End If
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB writes the backing fields directly, so loading never passes through
            ' the setters' change tracking.
            If LoadDataFromDB(lKey) = True Then
                lMBLAirPriIndex = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status field is assigned directly, so the ObjStatus setter's change tracking and
        ' data reset are bypassed.
        lObjStatus = SysObjStatusConstants.OBJ_LOADED
        Exit Function
L1:
        ' Any failure, including a missing row, blanks the whole object and sets it to OBJ_NEW
        ' with index 0, so the caller never keeps half-loaded data.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lMBLAirPriIndex
        End If
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMBLAirPriIndex And lObjStatus = SysObjStatusConstants.OBJ_LOADED Then
            lMBLAirPriIndex = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' After loading another row, for example CopyFromDB(9), the index becomes -1 and the
            ' status OBJ_NEW, so the next SaveToDB inserts a new row instead of updating row 9.
            lMBLAirPriIndex = -1
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_NEW
                    ' The new key is assigned before the insert runs. If the insert fails, the
                    ' object keeps that key and stays OBJ_NEW, so a retry asks for another key.
                    lMBLAirPriIndex = Val(G_objService.SB_GetNextIndex("TsMBLAirPri", "MBLAirPriIndex"))
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = SysObjStatusConstants.OBJ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' An update is keyed on lMBLAirPriIndex, so it relies on the index still being the
                ' one the row was loaded with.
                Case SysObjStatusConstants.OBJ_CHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                        lObjStatus = SysObjStatusConstants.OBJ_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded object has nothing to write and counts as a successful save.
                Case SysObjStatusConstants.OBJ_LOADED
                    SaveToDB = True
                ' Any other status, such as OBJ_DELETED, is refused without touching the database.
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
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        ' The key to delete may differ from the row this object holds. The object is still cleared
        ' afterwards in either case.
        If lKey < 0 Then
            lKey = lMBLAirPriIndex
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so concatenating it yields only a numeric literal.
            strSQL = "Delete From TsMBLAirPri Where MBLAirPriIndex= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) = True Then
                lObjStatus = SysObjStatusConstants.OBJ_NEW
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
        ' ClearData runs only after a successful delete. It sets the index to 0 and the status to
        ' OBJ_NEW, so a later SaveToDB inserts the blanked data as a new row.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From TsMBLAirPri Where MBLAirPriIndex = " & lKey)

        ' A missing row returns False without adding an error message. LoadFromDB then jumps to
        ' its error path and clears the object.
        If rsData.EOF = True Then
            rsData.Close()
            Return False
        End If
        LoadDataFromDB = True

        ' Strings go through SB_MyTrim and numbers through SB_MyVal before being stored. Both are
        ' provided by G_objService.
        strFeeGroupCode = G_objService.SB_MyTrim(rsData.Fields("FeeGroupCode").Value)
        strLinerNo = G_objService.SB_MyTrim(rsData.Fields("LinerNo").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(rsData.Fields("DischargePortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
        cWeiMinCount = G_objService.SB_MyVal(rsData.Fields("WeiMinCount").Value)
        cWeiLess45Count = G_objService.SB_MyVal(rsData.Fields("WeiLess45Count").Value)
        cWeiLess100Count = G_objService.SB_MyVal(rsData.Fields("WeiLess100Count").Value)
        cWeiLess300Count = G_objService.SB_MyVal(rsData.Fields("WeiLess300Count").Value)
        cWeiLess500Count = G_objService.SB_MyVal(rsData.Fields("WeiLess500Count").Value)
        cWeiLess1000Count = G_objService.SB_MyVal(rsData.Fields("WeiLess1000Count").Value)
        cWeiLess2000Count = G_objService.SB_MyVal(rsData.Fields("WeiLess2000Count").Value)
        cWeiMore2000Count = G_objService.SB_MyVal(rsData.Fields("WeiMore2000Count").Value)
        strMBLAirPriNote = G_objService.SB_MyTrim(rsData.Fields("MBLAirPriNote").Value)
        ' AllDelPortNos is read from its own column even though it is absent from the attribute
        ' list.
        strAllDelPortNos = G_objService.SB_MyTrim(rsData.Fields("AllDelPortNos").Value)
        rsData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TsMBLAirPri Set "
        ' Every string value passes through SB_FormatSQLString before being placed inside single
        ' quotes.
        strSQL = strSQL & "FeeGroupCode='" & G_objService.SB_FormatSQLString(strFeeGroupCode) & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "WeiMinCount=" & cWeiMinCount & ","
        strSQL = strSQL & "WeiLess45Count=" & cWeiLess45Count & ","
        strSQL = strSQL & "WeiLess100Count=" & cWeiLess100Count & ","
        strSQL = strSQL & "WeiLess300Count=" & cWeiLess300Count & ","
        strSQL = strSQL & "WeiLess500Count=" & cWeiLess500Count & ","
        strSQL = strSQL & "WeiLess1000Count=" & cWeiLess1000Count & ","
        strSQL = strSQL & "WeiLess2000Count=" & cWeiLess2000Count & ","
        strSQL = strSQL & "WeiMore2000Count=" & cWeiMore2000Count & ","
        strSQL = strSQL & "MBLAirPriNote='" & G_objService.SB_FormatSQLString(strMBLAirPriNote) & "'"
        ' The Where clause uses the in-memory index, so an index of -1 or 0 updates whatever row,
        ' if any, has that key.
        strSQL = strSQL & " Where MBLAirPriIndex=" & lMBLAirPriIndex
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into TsMBLAirPri ("
        ' The column list and the Values list below must stay in the same order, because the
        ' statement maps them by position.
        strSQL = strSQL & "MBLAirPriIndex,"
        strSQL = strSQL & "FeeGroupCode,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "AllDelPortNos,"
        strSQL = strSQL & "WeiMinCount,"
        strSQL = strSQL & "WeiLess45Count,"
        strSQL = strSQL & "WeiLess100Count,"
        strSQL = strSQL & "WeiLess300Count,"
        strSQL = strSQL & "WeiLess500Count,"
        strSQL = strSQL & "WeiLess1000Count,"
        strSQL = strSQL & "WeiLess2000Count,"
        strSQL = strSQL & "WeiMore2000Count,"
        strSQL = strSQL & "MBLAirPriNote"
        strSQL = strSQL & ") Values("
        ' The key placed here is the one SaveToDB just took from SB_GetNextIndex.
        strSQL = strSQL & lMBLAirPriIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & cWeiMinCount & ","
        strSQL = strSQL & cWeiLess45Count & ","
        strSQL = strSQL & cWeiLess100Count & ","
        strSQL = strSQL & cWeiLess300Count & ","
        strSQL = strSQL & cWeiLess500Count & ","
        strSQL = strSQL & cWeiLess1000Count & ","
        strSQL = strSQL & cWeiLess2000Count & ","
        strSQL = strSQL & cWeiMore2000Count & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLAirPriNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' The status field is written directly rather than through ObjStatus, which avoids
        ' recursion, because ObjStatus itself calls ClearData when it is set to OBJ_NEW.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
        ' The index becomes 0, not -1. The keyless guards in LoadFromDB and Delete check for a
        ' negative value, so they do not stop a call on a cleared object.
        lMBLAirPriIndex = 0
        strFeeGroupCode = ""
        strLinerNo = ""
        strLoadingPortNo = ""
        strDischargePortNo = ""
        strDeliveryPortNo = ""
        strAllDelPortNos = ""
        cWeiMinCount = 0
        cWeiLess45Count = 0
        cWeiLess100Count = 0
        cWeiLess300Count = 0
        cWeiLess500Count = 0
        cWeiLess1000Count = 0
        cWeiLess2000Count = 0
        cWeiMore2000Count = 0
        strMBLAirPriNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ' Shared by the constructor and by the OBJ_NEW branch of ObjStatus. A new object currently
        ' gets exactly the state ClearData produces.
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only OBJ_LOADED moves, to OBJ_CHANGED. A new object stays new, so it is still inserted
        ' in full. Changed and deleted objects keep their status.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
            Case SysConst.SysObjStatusConstants.OBJ_CHANGED
            Case SysConst.SysObjStatusConstants.OBJ_LOADED
                lObjStatus = SysObjStatusConstants.OBJ_CHANGED
            Case SysConst.SysObjStatusConstants.OBJ_DELETED
        End Select
    End Sub


    Private Sub SetSystemDefault()
        ' Only an empty loading port is filled from system parameter 102, so a value already set
        ' is never overwritten. The field is written directly, so the status is unaffected.
        If strLoadingPortNo = "" Then
            strLoadingPortNo = G_objService.LG_GetParaStr(102)
        End If
        ' When no combined delivery-port list is set, it falls back to the single delivery port,
        ' which is also "" right after construction.
        If strAllDelPortNos.Length = 0 Then strAllDelPortNos = strDeliveryPortNo

    End Sub

End Class
