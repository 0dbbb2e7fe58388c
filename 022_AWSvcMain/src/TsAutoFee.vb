Option Strict Off
Option Explicit On

Imports CalvoBex
Imports Fennoza.AWSysScript
Imports ADODB

''' <summary>
''' Holds one automatic fee rule and keeps it in step with the TsAutoFee table. A caller first
''' passes a connected service to SetService. Then LoadFromDB, CopyFromDB, SaveToDB or Delete run
''' through that service and move lObjStatus between New, Modified and Saved, which decides what SQL
''' SaveToDB issues.
''' </summary>
Public Class TsAutoFee
    Inherits SysBaseCargo

#Region " Types and Local Variables "
    ''' <summary>
    ''' Drives SaveToDB. New inserts a row, Modified runs an update, Saved writes nothing, and any
    ''' other value is an error. Property setters move Saved to Modified through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and nothing here clears it, so after several failures it
    ''' can hold earlier messages ahead of the latest one.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means the rule has no table row yet. SaveToDB replaces it with the ID returned by the
    ''' insert, and GetUpdateSQL and CheckFeeGroupNo target the row with this value.
    ''' </summary>
    Private lAutoFeeID As Integer '自动收费条款编号
    Private lAutoFeeType As Integer '自动收费类型(进出口类型),0=进口,1=出口
    Private strCustomerNo As String '客户代号,该客户代号必须是上次客户或往来单位,加入客户代号是为了以后的扩展
    Private strAgentNo As String '代理人代号,该代理人代号必须是上次客户或往来单位,加入代理人代号是为了以后的扩展
    Private strLoadingPortNo As String '装货港代号
    Private strDischargePortNo As String '卸货港代号
    Private strDeliveryPortNo As String '交货港代号
    Private strFeeGroupNo As String '费用明细组代号
    Private lNominateCount As Integer '指定承运人条款个数
    Private lTranshipCount As Integer '中转条款个数
    Private lImExType As Integer '1=内贸,0=外贸
    Private lAirSeaType As Integer '1=海运,0=空运,2=全部
    ''' <summary>
    ''' ClearData starts new rules at -1, so a rule that has never been loaded or set carries -1
    ''' rather than a value from the listed range.
    ''' </summary>
    Private lPriceID As Integer '客户资料表的价格ID,可填0，1,2，3，4，5，6
    ''' <summary>
    ''' If this is empty when saving, CheckData copies strDeliveryPortNo into it. A saved rule
    ''' therefore always has at least its own delivery port here.
    ''' </summary>
    Private strAllDelPortNos As String
    Private lWeekType As Integer '0=单周,1=双周,2=单双周
#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' Calling ClearData through SetDefaultNew means a fresh object is New with ID -1, so its first
    ''' SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method below goes through G_objService, so this must succeed before loading,
    ''' saving or deleting. An unconnected service is rejected and leaves the previous G_objService
    ''' in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Setting this directly does not go through ChangeObjStatus, so a caller can force a state.
    ''' For example, setting Modified makes SaveToDB run an update even when no field changed.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '//////////////////////////////////////////////////////////////////////////////////////////////////

    Public Property AutoFeeID() As Integer
        Get
            AutoFeeID = lAutoFeeID
        End Get
        Set(ByVal Value As Integer)
            lAutoFeeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each setter below calls ChangeObjStatus only when the value really differs, so assigning the
    ''' same value to a Saved rule keeps it Saved and SaveToDB writes nothing.
    ''' </summary>
    Public Property AutoFeeType() As Integer
        Get
            AutoFeeType = lAutoFeeType
        End Get
        Set(ByVal Value As Integer)
            If lAutoFeeType <> Value Then
                lAutoFeeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' does not count as a change.
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllDelPortNos() As String
        Get
            AllDelPortNos = strAllDelPortNos
        End Get
        Set(ByVal Value As String)
            If strAllDelPortNos <> Value Then
                strAllDelPortNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeGroupNo() As String
        Get
            FeeGroupNo = strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            If strFeeGroupNo <> Value Then
                strFeeGroupNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NominateCount() As Integer
        Get
            NominateCount = lNominateCount
        End Get
        Set(ByVal Value As Integer)
            If lNominateCount <> Value Then
                lNominateCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TranshipCount() As Integer
        Get
            TranshipCount = lTranshipCount
        End Get
        Set(ByVal Value As Integer)
            If lTranshipCount <> Value Then
                lTranshipCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get
        Set(ByVal Value As Integer)
            If lPriceID <> Value Then
                lPriceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WeekType() As Integer
        Get
            WeekType = lWeekType
        End Get
        Set(ByVal Value As Integer)
            If lWeekType <> Value Then
                lWeekType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '//////////////////////////////////////////////////////////////////////////////////////////////////

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error after this point jumps to L1, which clears the object. A failed load
        ' therefore never leaves half-filled fields.
        On Error GoTo L1

        ' With no argument, the key comes from the current ID. If both are negative, the method
        ' returns False before touching the database and keeps the current data.
        If (lKey < 0) Then lKey = lAutoFeeID
        If (lKey < 0) Then Return False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB fills every field except the ID, so the ID is set here only after
                ' the row was found.
                lAutoFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marking the rule Saved makes the next setter call switch it to Modified, so a later
        ' SaveToDB updates the row instead of inserting a new one.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Saved
        Exit Function

L1:
        ' ClearData resets the ID to -1 and the status to New, so after a failed load a SaveToDB
        ' would insert an empty rule rather than update anything.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored rule into an unsaved duplicate. The next SaveToDB inserts it as a new row
    ''' with a new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bDataFinded As Boolean

        If (lKey < 0) Then lKey = lAutoFeeID
        If (lKey < 0) Then
            CopyFromDB = False
        Else
            ' If this object already holds that saved row, nothing is reread. The ID is dropped
            ' and the status becomes New, as on the reload path.
            If lKey = lAutoFeeID And _
               lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Saved Then
                lAutoFeeID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
                Return True
            End If

            bDataFinded = LoadFromDB(lKey)

            If bDataFinded Then
                ' The copy must not point at the source row. With ID -1 and status New,
                ' GetUpdateSQL is never used for it.
                lAutoFeeID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String


        If G_objService.DB_IsConnect() Then
            '检查必要的数据格式
            CheckData()

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' A returned ID of 0 or less counts as a failed insert. The status then stays
                    ' New, so a retry inserts again.
                    lAutoFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAutoFeeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Saved
                        '检查明细组号,并重新设定自动费用组号
                        Call CheckFeeGroupNo()
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatus_Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing to write, yet it still counts as success, so callers can call SaveToDB
                ' without checking for changes.
                Case SysConst.SysObjStatusConstants.SysObjStatus_Saved
                    SaveToDB = True
                ' This covers Deleted and any other state, which cannot be saved.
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

        ' Same key fallback as LoadFromDB. With no usable key, it fails early with a message and
        ' keeps the data.
        If (lKey < 0) Then lKey = lAutoFeeID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' Both statements go in one batch, joined by CR LF. The TsInputFee rows come first
            ' because they are found through a join on this rule's FeeGroupNo, which needs the
            ' TsAutoFee row that the second statement removes. They are kept while another rule
            ' still uses the same FeeGroupNo, as a copy made by CopyFromDB does.
            Dim cmdGrp As New ADODB.Command
            Dim rsGrp As ADODB.Recordset
            cmdGrp.ActiveConnection = G_objService.DBConnection
            cmdGrp.CommandText = "Select 1 From TsAutoFee A,TsAutoFee B Where B.FeeGroupNo=A.FeeGroupNo And A.AutoFeeID=? And B.AutoFeeID<>?"
            cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@AutoFeeID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@OtherID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
            rsGrp = cmdGrp.Execute()
            strSQL = ""
            If rsGrp.EOF Then
                strSQL = "Delete TsInputFee From TsInputFee,TsAutoFee Where " & _
                         "TsInputFee.FeeGroupNo=TsAutoFee.FeeGroupNo and " & _
                         "TsAutoFee.AutoFeeID= " & lKey & Chr(13) & Chr(10)
            End If
            rsGrp.Close()

            strSQL = strSQL & "Delete From TsAutoFee Where AutoFeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status becomes New and ClearData then resets the ID, so a SaveToDB after
                ' deleting would insert the rule as a new row, not update a missing one.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New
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

        ' This clears the fields even when lKey named a different rule than the one loaded here.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with the given ID straight into the fields, bypassing the setters so the
    ''' status is not touched. If no row is found, it returns False and leaves the fields as they
    ''' were, and LoadFromDB then clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRecord As Recordset

        objRecord = G_objService.DB_ExecSelectSQL("Select * From TsAutoFee Where AutoFeeID = " & lKey, False)
        If objRecord.EOF Then
            objRecord.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim. The columns read
        ' here must match those written by GetInsertSQL and GetUpdateSQL.
        lAutoFeeType = G_objService.SB_MyVal(objRecord.Fields("AutoFeeType").Value)

        strCustomerNo = G_objService.SB_MyTrim(objRecord.Fields("CustomerNo").Value)

        strAgentNo = G_objService.SB_MyTrim(objRecord.Fields("AgentNo").Value)

        strLoadingPortNo = G_objService.SB_MyTrim(objRecord.Fields("LoadingPortNo").Value)

        strDischargePortNo = G_objService.SB_MyTrim(objRecord.Fields("DischargePortNo").Value)

        strDeliveryPortNo = G_objService.SB_MyTrim(objRecord.Fields("DeliveryPortNo").Value)

        strAllDelPortNos = G_objService.SB_MyTrim(objRecord.Fields("AllDelPortNos").Value)

        strFeeGroupNo = G_objService.SB_MyTrim(objRecord.Fields("FeeGroupNo").Value)

        lNominateCount = G_objService.SB_MyVal(objRecord.Fields("NominateCount").Value)

        lTranshipCount = G_objService.SB_MyVal(objRecord.Fields("TranshipCount").Value)

        lImExType = G_objService.SB_MyVal(objRecord.Fields("ImExType").Value)

        lAirSeaType = G_objService.SB_MyVal(objRecord.Fields("AirSeaType").Value)

        lPriceID = G_objService.SB_MyVal(objRecord.Fields("PriceID").Value)

        lWeekType = G_objService.SB_MyVal(objRecord.Fields("WeekType").Value)
        objRecord.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRecord Is Nothing AndAlso objRecord.State <> ObjectStateEnum.adStateClosed Then objRecord.Close()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Writes every field back to the row named by lAutoFeeID. Text values pass through
    ''' SB_FormatSQLString inside single quotes, and integers are added unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsAutoFee Set "

        strSQL = strSQL & "AutoFeeType=" & lAutoFeeType & ","

        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"

        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"

        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"

        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"

        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"

        strSQL = strSQL & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"

        strSQL = strSQL & "FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"

        strSQL = strSQL & "NominateCount=" & lNominateCount & ","

        strSQL = strSQL & "TranshipCount=" & lTranshipCount & ","

        strSQL = strSQL & "ImExType=" & lImExType & ","

        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","

        strSQL = strSQL & "PriceID=" & lPriceID & ","

        strSQL = strSQL & "WeekType=" & lWeekType

        ' With ID -1 no row matches, so only a status of Modified with a real ID changes stored
        ' data.
        strSQL = strSQL & " Where AutoFeeID=" & lAutoFeeID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' AutoFeeID is not in the column list. The database assigns it and SaveToDB reads it back
    ''' through DB_GetInsertID. A new column must be added at the same position in both lists, and
    ''' also in LoadDataFromDB, GetUpdateSQL and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsAutoFee ("

        strSQL = strSQL & "AutoFeeType,"

        strSQL = strSQL & "CustomerNo,"

        strSQL = strSQL & "AgentNo,"

        strSQL = strSQL & "LoadingPortNo,"

        strSQL = strSQL & "DischargePortNo,"

        strSQL = strSQL & "DeliveryPortNo,"

        strSQL = strSQL & "AllDelPortNos,"

        strSQL = strSQL & "FeeGroupNo,"

        strSQL = strSQL & "NominateCount,"

        strSQL = strSQL & "TranshipCount,"

        strSQL = strSQL & "ImExType,"

        strSQL = strSQL & "AirSeaType,"

        strSQL = strSQL & "PriceID,"

        strSQL = strSQL & "WeekType"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lAutoFeeType & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"

        strSQL = strSQL & lNominateCount & ","

        strSQL = strSQL & lTranshipCount & ","

        strSQL = strSQL & lImExType & ","

        strSQL = strSQL & lAirSeaType & ","

        strSQL = strSQL & lPriceID & ","

        strSQL = strSQL & lWeekType

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty state and marks the rule New with ID -1. LoadFromDB, Delete
    ''' and the constructor all rely on this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_New

        lAutoFeeID = -1 '自动收费条款编号

        lAutoFeeType = 0 '自动收费类型,0=进口,1=出口

        strCustomerNo = "" '客户代号

        strAgentNo = "" '代理人代号

        strLoadingPortNo = "" '装货港代号

        strDischargePortNo = "" '卸货港代号

        strDeliveryPortNo = "" '交货港代号

        strAllDelPortNos = ""

        strFeeGroupNo = "" '费用明细组代号

        lNominateCount = 0 '指定承运人条款个数

        lTranshipCount = 0 '中转条款个数

        lImExType = 0 '1=内贸,0=外贸

        lAirSeaType = 0 '1=海运,0=空运,2=全部

        lPriceID = -1

        lWeekType = 0 '0=单周,1=双周,2=单双周

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved becomes Modified. A New rule that is edited stays New so it is still inserted,
    ''' and Modified or Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatus_New
                'Maintain current state
            Case SysConst.SysObjStatusConstants.SysObjStatus_Modified
                'Maintain current state
            Case SysConst.SysObjStatusConstants.SysObjStatus_Saved
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Modified
            Case SysConst.SysObjStatusConstants.SysObjStatus_Deleted
                'Maintain current state
        End Select
    End Sub

    ''' <summary>
    ''' Called only after a successful insert, when lAutoFeeID is the new ID. For example, a rule
    ''' saved with an empty group number and given ID 57 gets "ATF57" in both the field and the row.
    ''' </summary>
    Private Sub CheckFeeGroupNo()
        Dim strSQL As String

        '没有明细组号才重新自动生成组号
        If Len(strFeeGroupNo) = 0 Then
            strFeeGroupNo = "ATF" & lAutoFeeID.ToString
            strSQL = "Update TsAutoFee Set FeeGroupNo='" & strFeeGroupNo & "' Where AutoFeeID=" & lAutoFeeID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If

    End Sub

    ''' <summary>
    ''' Fills defaults before saving. For example, with DeliveryPortNo "X" and an empty
    ''' AllDelPortNos, the list becomes "X". A list that is already filled is kept even if the
    ''' delivery port has changed.
    ''' </summary>
    Private Sub CheckData()

        If strAllDelPortNos.Length = 0 Then
            strAllDelPortNos = strDeliveryPortNo
        End If


    End Sub

#End Region

End Class
