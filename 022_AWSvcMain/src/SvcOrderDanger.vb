Option Strict Off
Option Explicit On 

Imports CalvoBex
Imports ADODB
''' <summary>
''' Holds one dangerous-goods row of table SvcOrderDanger in private fields and tracks in lObjStatus
''' whether the row is new, loaded or edited. SaveToDB turns that state into an INSERT or an UPDATE,
''' and Delete removes the row, all on the connection held in G_objService. Every data method goes
''' through G_objService, so a connected service must be in place before LoadFromDB, SaveToDB,
''' Delete or setting UNCode. Failures come back as a False return plus text in ErrorMessage, not as
''' exceptions.
''' </summary>
Public Class SvcOrderDanger
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB switches on: New means insert, Modify means update, LoadOK
    ''' means there is nothing to write. ClearData starts it at New, a successful load or save sets
    ''' LoadOK, and the property setters move LoadOK to Modify through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text of failed calls; the error handlers append to it and nothing in this class resets it,
    ''' so messages from earlier failures stay at the front.
    ''' </summary>
    Private strErrorMsg As String

    '每个具体类的基本成员数据定义
    Private lOrderDangerID As Integer

    Private strIMDGCode As String
    Private strClassCode As String      '等级和项别或者分类号
    Private strUNCode As String      '联合国编码
    Private strDeclareCode As String      '商检编码
    Private dtCustomDate As Date      '订舱日期，当CustomDate>ETD时提示"订舱日期不应晚于ETD"
    Private strCustomPersonNo As String      '订舱人员
    Private strCarrierAgentNo As String      '承运商所授予的顺序号
    Private strFlashPoint As String      '闪点，从Tsdg表中取得
    Private strPackage As String      '包装组，从Tsdg表中取得
    Private strEMS As String      'EMS，从Tsdg表中取得
    Private strMFAGCode As String      'MFAG，从Tsdg表中取得
    Private strDangerNote As String      '备注，例如LQ1(10kg)
    Private strProperShpName As String
    Private strMarinePollute As String      '海洋污染物
    Private strProperShpNameC As String      '书面说明
    Private strPackBinCode As String      '包装件/散装货
    Private strVessleNameC As String
    Private strVoyageC As String
    Private strSubsidiaryRisk As String
    Private strLoadAddress As String
    Private strDgrShipper As String      '危险品货物托运人（厂家）
    Private lDgrQuantity As Integer      '危险品包装件数
    Private cDgrWeight As Decimal      '危险品净重
    Private lDangerDocIndex As Integer      '指向危险品所在行的行号，其它危险品数据表均指向该数据表

    ''' <summary>
    ''' Every new object starts empty with status New and ID -1, so a fresh instance is saved as an
    ''' insert.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; with a disconnected service
    ''' G_objService keeps its previous value and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Writing this directly bypasses the setters' rule, so a caller can force a state, e.g. set
    ''' Modify on a loaded row to make SaveToDB issue an UPDATE although no field changed.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal avnewValue As SysConst.SysObjStatusConstants)
            If lObjStatus <> avnewValue Then
                lObjStatus = avnewValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String

        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data properties, setting the key does not touch lObjStatus; assigning an ID and
    ''' then calling LoadFromDB with no argument loads that row.
    ''' </summary>
    Public Property OrderDangerID() As Integer
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal avnewValue As Integer)
            lOrderDangerID = avnewValue
        End Set
    End Property

    ''' <summary>
    ''' GetFromTsDanger overwrites this with the reference row's IMDGCode whenever a UNCode change
    ''' finds a match.
    ''' </summary>
    Public Property IMDGCode() As String
        Get
            IMDGCode = strIMDGCode
        End Get
        Set(ByVal avnewValue As String)

            ' Every data setter follows this pattern: only a real change is stored and passed to
            ' ChangeObjStatus, so assigning the same value to a loaded record leaves it LoadOK and
            ' SaveToDB writes nothing.
            If strIMDGCode <> avnewValue Then
                strIMDGCode = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassCode() As String      '等级和项别或者分类号
        Get
            ClassCode = strClassCode
        End Get
        Set(ByVal avnewValue As String)

            ' GetFromTsDanger fills this from the reference field classOrDiv.
            If strClassCode <> avnewValue Then
                strClassCode = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UNCode() As String      '联合国编码
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal avnewValue As String)

            If strUNCode <> avnewValue Then
                strUNCode = avnewValue
                Call ChangeObjStatus()
                ' A non-empty new UN number triggers a lookup in the IMDG reference table, which
                ' overwrites the hazard fields through their setters. Clearing the UN number to ""
                ' leaves the hazard fields filled earlier as they are. Because LoadDataFromDB
                ' writes strUNCode directly, loading a row never runs this lookup.
                If strUNCode <> "" Then
                    Call GetFromTsDanger()
                End If

            End If
        End Set
    End Property

    Public Property DeclareCode() As String      '商检编码
        Get
            DeclareCode = strDeclareCode
        End Get
        Set(ByVal avnewValue As String)

            If strDeclareCode <> avnewValue Then
                strDeclareCode = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '订舱日期，当CustomDate>ETD时提示"订舱日期不应晚于ETD"
    Public Property CustomDate() As DateTime
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal avnewValue As DateTime)

            ' The values are compared as full date-time values, so a change in the time part alone
            ' also marks the record modified.
            If dtCustomDate <> avnewValue Then
                dtCustomDate = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomPersonNo() As String      '订舱人员
        Get
            CustomPersonNo = strCustomPersonNo
        End Get
        Set(ByVal avnewValue As String)

            If strCustomPersonNo <> avnewValue Then
                strCustomPersonNo = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierAgentNo() As String      '承运商所授予的顺序号
        Get
            CarrierAgentNo = strCarrierAgentNo
        End Get
        Set(ByVal avnewValue As String)

            If strCarrierAgentNo <> avnewValue Then
                strCarrierAgentNo = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FlashPoint() As String          '闪点，从Tsdg表中取得
        Get
            FlashPoint = strFlashPoint
        End Get
        Set(ByVal avnewValue As String)

            ' A value set here is replaced when a later non-empty UNCode change finds a reference
            ' row, because GetFromTsDanger assigns FlashPoint through this setter.
            If strFlashPoint <> avnewValue Then
                strFlashPoint = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Package() As String          '包装组，从Tsdg表中取得
        Get
            Package = strPackage
        End Get
        Set(ByVal avnewValue As String)

            ' GetFromTsDanger fills this from the reference field PackingGrp.
            If strPackage <> avnewValue Then
                strPackage = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMS() As String          'EMS，从Tsdg表中取得
        Get
            EMS = strEMS
        End Get
        Set(ByVal avnewValue As String)

            If strEMS <> avnewValue Then
                strEMS = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MFAGCode() As String          'MFAG，从Tsdg表中取得
        Get
            MFAGCode = strMFAGCode
        End Get
        Set(ByVal avnewValue As String)

            If strMFAGCode <> avnewValue Then
                strMFAGCode = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerNote() As String          '备注，例如LQ1(10kg)
        Get
            DangerNote = strDangerNote
        End Get
        Set(ByVal avnewValue As String)

            If strDangerNote <> avnewValue Then
                strDangerNote = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetFromTsDanger cuts the reference value to its first 255 characters before assigning it
    ''' here; values set directly are not shortened.
    ''' </summary>
    Public Property ProperShpName() As String
        Get
            ProperShpName = strProperShpName
        End Get
        Set(ByVal avnewValue As String)

            If strProperShpName <> avnewValue Then
                strProperShpName = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MarinePollute() As String          '海洋污染物
        Get
            MarinePollute = strMarinePollute
        End Get
        Set(ByVal avnewValue As String)

            If strMarinePollute <> avnewValue Then
                strMarinePollute = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProperShpNameC() As String      '书面说明
        Get
            ProperShpNameC = strProperShpNameC
        End Get
        Set(ByVal avnewValue As String)

            ' GetFromTsDanger fills this from the reference field Ibc_Provide.
            If strProperShpNameC <> avnewValue Then
                strProperShpNameC = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackBinCode() As String          '包装件/散装货
        Get
            PackBinCode = strPackBinCode
        End Get
        Set(ByVal avnewValue As String)

            If strPackBinCode <> avnewValue Then
                strPackBinCode = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal avnewValue As String)

            If strVessleNameC <> avnewValue Then
                strVessleNameC = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageC() As String
        Get
            VoyageC = strVoyageC
        End Get
        Set(ByVal avnewValue As String)

            If strVoyageC <> avnewValue Then
                strVoyageC = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubsidiaryRisk() As String
        Get
            SubsidiaryRisk = strSubsidiaryRisk
        End Get
        Set(ByVal avnewValue As String)

            If strSubsidiaryRisk <> avnewValue Then
                strSubsidiaryRisk = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LoadAddress() As String
        Get
            LoadAddress = strLoadAddress
        End Get
        Set(ByVal avnewValue As String)

            If strLoadAddress <> avnewValue Then
                strLoadAddress = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DgrShipper() As String      '危险品货物托运人（厂家）
        Get
            DgrShipper = strDgrShipper
        End Get
        Set(ByVal avnewValue As String)

            If strDgrShipper <> avnewValue Then
                strDgrShipper = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DgrQuantity() As Integer      '危险品包装件数
        Get
            DgrQuantity = lDgrQuantity
        End Get
        Set(ByVal avnewValue As Integer)

            ' Stored as Integer; GetUpdateSQL and GetInsertSQL write it as an unquoted number.
            If lDgrQuantity <> avnewValue Then
                lDgrQuantity = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DgrWeight() As Decimal      '危险品净重
        Get
            DgrWeight = cDgrWeight
        End Get
        Set(ByVal avnewValue As Decimal)

            ' Stored as Decimal and written unquoted into the SQL, so its text form depends on the
            ' string conversion shown in GetUpdateSQL.
            If cDgrWeight <> avnewValue Then
                cDgrWeight = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DangerDocIndex() As Integer      '指向危险品所在行的行号，其它危险品数据表均指向该数据表
        Get
            DangerDocIndex = lDangerDocIndex
        End Get
        Set(ByVal avnewValue As Integer)

            If lDangerDocIndex <> avnewValue Then
                lDangerDocIndex = avnewValue

                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row lKey, or the current ID when lKey is omitted or negative, into the fields. On
    ''' success it sets the ID and status LoadOK; on any failure it empties the object with
    ''' ClearData and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lOrderDangerID
        End If

        ' With no usable key, e.g. a fresh object whose ID is -1, it returns False before any
        ' database work and leaves ErrorMessage untouched.
        If lKey < 0 Then Exit Function

        LoadFromDB = False


        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails; in
            ' either case control goes to the cleanup at L1.
            If LoadDataFromDB(lKey) = True Then
                lOrderDangerID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after the row has been read, so the values filled by LoadDataFromDB count as
        ' unchanged until a setter alters one of them.
        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoadOK

        Exit Function

L1:
        ' A failed load discards any unsaved edits and leaves status New with ID -1, not LoadFail,
        ' so a later SaveToDB would insert the emptied record.
        Call ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Prepares this object to become a new record holding the values of row lKey, so the next
    ''' SaveToDB inserts a copy instead of updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lOrderDangerID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lOrderDangerID And lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoadOK Then
            lOrderDangerID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew

            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) = True Then
            ' Example: CopyFromDB(42) on an object holding another row loads row 42, then sets ID
            ' -1 and status New, so SaveToDB inserts a new row and stores its new key here.
            lOrderDangerID = -1

            lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew

            CopyFromDB = True
            Exit Function
        Else
            CopyFromDB = False
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Writes the record according to lObjStatus and, for a new row only, links it to the bill
    ''' given by lFromType and lBillKey. It also returns True when there was nothing to write.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1

        Dim strSql As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysObjStatusNew
                    strSql = GetInsertSQL()


                    ' The INSERT has no OrderDangerID column; the key comes back from
                    ' DB_GetInsertID, and any value not above zero is treated as a failed insert.
                    lOrderDangerID = G_objService.DB_GetInsertID(strSql)

                    '新增数据
                    If lOrderDangerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoadOK
                        SaveToDB = True

                        ' Runs the statement that GetSetIDsString builds from lFromType, the
                        ' billOrderDangerID constant, lBillKey and the new key. By this point the
                        ' status is already LoadOK; a failed link makes the result False. Updates of
                        ' existing rows never repeat this link.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.billOrderDangerID, lBillKey, lOrderDangerID)) Then
                            strErrorMsg = "关联单据错误!"

                            GoTo L1
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"

                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.sysObjStatusModify
                    ' The UPDATE rewrites every data column, not only the changed ones, and finds
                    ' the row by lOrderDangerID.
                    strSql = GetUpdateSQL()


                    If G_objService.DB_ExecUpdateSQL(strSql) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusLoadOK
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"

                        GoTo L1
                    End If

                ' A loaded record that has not changed reports success without any database call.
                Case SysConst.SysObjStatusConstants.sysObjStatusLoadOK
                    SaveToDB = True

                    Exit Function
                ' Any other state, such as LoadFail, is refused with an error message.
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
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes row lKey, or the current ID when no key is given. On success it empties this object
    ''' with ClearData, even when lKey named a different row from the one the object holds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSql As String

        If lKey < 0 Then
            lKey = lOrderDangerID
        End If

        ' Unlike LoadFromDB, a missing key here also sets an error message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then

            ' The key is an Integer, so it is concatenated without quotes.
            strSql = "Delete SvcOrderDanger Where OrderDangerID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSql) Then
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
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

        ' Reached only after a successful delete; the object returns to status New with ID -1, so
        ' a following SaveToDB would insert its now-empty fields as a new row.
        Call ClearData()

        Exit Function


L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one row by key straight into the private fields, bypassing the setters so that neither
    ''' ChangeObjStatus nor the UNCode lookup runs. Returns False when no row matches or an error
    ''' occurs.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsTemp As Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderDanger Where OrderDangerID = " & lKey)

        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Text columns go through SB_MyTrim, the date through DB_MyDate and numbers through
        ' SB_MyVal. Under Option Strict Off the SB_MyVal result is converted implicitly to Integer
        ' or Decimal on assignment.
        strIMDGCode = G_objService.SB_MyTrim(rsTemp.Fields("IMDGCode").Value)
        strClassCode = G_objService.SB_MyTrim(rsTemp.Fields("ClassCode").Value)
        strUNCode = G_objService.SB_MyTrim(rsTemp.Fields("UNCode").Value)
        strDeclareCode = G_objService.SB_MyTrim(rsTemp.Fields("DeclareCode").Value)
        dtCustomDate = G_objService.DB_MyDate(rsTemp.Fields("CustomDate").Value)
        strCustomPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomPersonNo").Value)
        strCarrierAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("CarrierAgentNo").Value)
        strFlashPoint = G_objService.SB_MyTrim(rsTemp.Fields("FlashPoint").Value)
        strPackage = G_objService.SB_MyTrim(rsTemp.Fields("Package").Value)
        strEMS = G_objService.SB_MyTrim(rsTemp.Fields("EMS").Value)
        strMFAGCode = G_objService.SB_MyTrim(rsTemp.Fields("MFAGCode").Value)
        strDangerNote = G_objService.SB_MyTrim(rsTemp.Fields("DangerNote").Value)
        strProperShpName = G_objService.SB_MyTrim(rsTemp.Fields("ProperShpName").Value)
        strMarinePollute = G_objService.SB_MyTrim(rsTemp.Fields("MarinePollute").Value)
        strProperShpNameC = G_objService.SB_MyTrim(rsTemp.Fields("ProperShpNameC").Value)
        strPackBinCode = G_objService.SB_MyTrim(rsTemp.Fields("PackBinCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsTemp.Fields("VessleNameC").Value)
        strVoyageC = G_objService.SB_MyTrim(rsTemp.Fields("VoyageC").Value)
        strSubsidiaryRisk = G_objService.SB_MyTrim(rsTemp.Fields("SubsidiaryRisk").Value)
        strLoadAddress = G_objService.SB_MyTrim(rsTemp.Fields("LoadAddress").Value)
        strDgrShipper = G_objService.SB_MyTrim(rsTemp.Fields("DgrShipper").Value)
        lDgrQuantity = G_objService.SB_MyVal(rsTemp.Fields("DgrQuantity").Value)
        cDgrWeight = G_objService.SB_MyVal(rsTemp.Fields("DgrWeight").Value)
        lDangerDocIndex = G_objService.SB_MyVal(rsTemp.Fields("DangerDocIndex").Value)
        rsTemp.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ObjectStateEnum.adStateOpen Then
            rsTemp.Close()
        End If
        LoadDataFromDB = False
        Exit Function

    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every data column from the current fields: text quoted after
    ''' SB_FormatSQLString, the date as a quoted literal, numbers unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSqlTemp As String

        '产生UpdateSql语句
        strSqlTemp = "Update SvcOrderDanger Set "
        strSqlTemp = strSqlTemp & "IMDGCode='" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSqlTemp = strSqlTemp & "ClassCode='" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSqlTemp = strSqlTemp & "UNCode='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSqlTemp = strSqlTemp & "DeclareCode='" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        ' Example: the ClearData default becomes '1900-01-01 00:00:00'. GetInsertSQL uses the same
        ' format, so both statements write dates in the same way.
        strSqlTemp = strSqlTemp & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlTemp = strSqlTemp & "CustomPersonNo='" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSqlTemp = strSqlTemp & "CarrierAgentNo='" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSqlTemp = strSqlTemp & "FlashPoint='" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSqlTemp = strSqlTemp & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSqlTemp = strSqlTemp & "EMS='" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSqlTemp = strSqlTemp & "MFAGCode='" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSqlTemp = strSqlTemp & "DangerNote='" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSqlTemp = strSqlTemp & "ProperShpName='" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSqlTemp = strSqlTemp & "MarinePollute='" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSqlTemp = strSqlTemp & "ProperShpNameC='" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSqlTemp = strSqlTemp & "PackBinCode='" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSqlTemp = strSqlTemp & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSqlTemp = strSqlTemp & "VoyageC='" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSqlTemp = strSqlTemp & "SubsidiaryRisk='" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSqlTemp = strSqlTemp & "LoadAddress='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSqlTemp = strSqlTemp & "DgrShipper='" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        ' Numbers are appended with Visual Basic's string conversion; e.g. DgrQuantity 3,
        ' DgrWeight 12.5 and DangerDocIndex 0 give "DgrQuantity=3,DgrWeight=12.5,DangerDocIndex=0"
        ' under a culture that uses a period for decimals.
        strSqlTemp = strSqlTemp & "DgrQuantity=" & lDgrQuantity & ","
        strSqlTemp = strSqlTemp & "DgrWeight=" & cDgrWeight & ","
        strSqlTemp = strSqlTemp & "DangerDocIndex=" & lDangerDocIndex & ""

        ' The leading space keeps the WHERE clause apart from the last value.
        strSqlTemp = strSqlTemp & " Where OrderDangerID=" & lOrderDangerID

        GetUpdateSQL = strSqlTemp

    End Function

    ''' <summary>
    ''' Builds an INSERT with the same 24 data columns as GetUpdateSQL. The column list and the
    ''' value list match only by position, so adding or moving a field means changing both lists at
    ''' the same place, along with GetUpdateSQL and LoadDataFromDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSqlTemp As String

        '产生InsertSql语句
        strSqlTemp = "Insert Into SvcOrderDanger ("

        strSqlTemp = strSqlTemp & "IMDGCode,"
        strSqlTemp = strSqlTemp & "ClassCode,"
        strSqlTemp = strSqlTemp & "UNCode,"
        strSqlTemp = strSqlTemp & "DeclareCode,"
        strSqlTemp = strSqlTemp & "CustomDate,"
        strSqlTemp = strSqlTemp & "CustomPersonNo,"
        strSqlTemp = strSqlTemp & "CarrierAgentNo,"
        strSqlTemp = strSqlTemp & "FlashPoint,"
        strSqlTemp = strSqlTemp & "Package,"
        strSqlTemp = strSqlTemp & "EMS,"
        strSqlTemp = strSqlTemp & "MFAGCode,"
        strSqlTemp = strSqlTemp & "DangerNote,"
        strSqlTemp = strSqlTemp & "ProperShpName,"
        strSqlTemp = strSqlTemp & "MarinePollute,"
        strSqlTemp = strSqlTemp & "ProperShpNameC,"
        strSqlTemp = strSqlTemp & "PackBinCode,"
        strSqlTemp = strSqlTemp & "VessleNameC,"
        strSqlTemp = strSqlTemp & "VoyageC,"
        strSqlTemp = strSqlTemp & "SubsidiaryRisk,"
        strSqlTemp = strSqlTemp & "LoadAddress,"
        strSqlTemp = strSqlTemp & "DgrShipper,"
        strSqlTemp = strSqlTemp & "DgrQuantity,"
        strSqlTemp = strSqlTemp & "DgrWeight,"
        strSqlTemp = strSqlTemp & "DangerDocIndex"

        ' OrderDangerID is not in the list; SaveToDB takes the key from DB_GetInsertID after this
        ' statement runs.
        strSqlTemp = strSqlTemp & ") Values("

        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        strSqlTemp = strSqlTemp & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSqlTemp = strSqlTemp & "'" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        strSqlTemp = strSqlTemp & lDgrQuantity & ","
        strSqlTemp = strSqlTemp & cDgrWeight & ","
        strSqlTemp = strSqlTemp & lDangerDocIndex & ""

        strSqlTemp = strSqlTemp & ")"

        GetInsertSQL = strSqlTemp

    End Function

    ''' <summary>
    ''' Resets every field to its empty default and sets status New and ID -1. The constructor, a
    ''' failed LoadFromDB and a successful Delete all rely on it. ErrorMessage is not reset here.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusNew
        lOrderDangerID = -1

        strIMDGCode = ""
        strClassCode = ""      '等级和项别或者分类号
        strUNCode = ""      '联合国编码
        strDeclareCode = ""      '商检编码
        ' The empty date is 1900-01-01 rather than the Date default, and this value is what gets
        ' saved when no date was set.
        dtCustomDate = CDate("1900-01-01")      '订舱日期，当CustomDate>ETD时提示"订舱日期不应晚于ETD"
        strCustomPersonNo = ""      '订舱人员
        strCarrierAgentNo = ""      '承运商所授予的顺序号
        strFlashPoint = ""      '闪点，从Tsdg表中取得
        strPackage = ""      '包装组，从Tsdg表中取得
        strEMS = ""      'EMS，从Tsdg表中取得
        strMFAGCode = ""      'MFAG，从Tsdg表中取得
        strDangerNote = ""      '备注，例如LQ1(10kg)
        strProperShpName = ""
        strMarinePollute = ""      '海洋污染物
        strProperShpNameC = ""      '书面说明
        strPackBinCode = ""      '包装件/散装货
        strVessleNameC = ""
        strVoyageC = ""
        strSubsidiaryRisk = ""
        strLoadAddress = ""
        strDgrShipper = ""      '危险品货物托运人（厂家）
        lDgrQuantity = 0      '危险品包装件数
        cDgrWeight = 0      '危险品净重
        lDangerDocIndex = 0      '指向危险品所在行的行号，其它危险品数据表均指向该数据表

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only LoadOK changes, to Modify. A New record must stay New so SaveToDB still inserts it,
    ''' Modify is already marked, and LoadFail is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysObjStatusNew
            Case SysConst.SysObjStatusConstants.sysObjStatusModify
            Case SysConst.SysObjStatusConstants.sysObjStatusLoadOK
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusModify
            Case SysConst.SysObjStatusConstants.sysObjStatusLoadFail
        End Select
    End Sub

    ''' <summary>
    ''' Looks up strUNCode in the IMDG reference table through a fresh TsIMDG on the same service.
    ''' If a row is found, it copies the hazard fields in through the public setters, so each
    ''' changed value also moves a loaded record to Modify. When no row is found, nothing changes
    ''' and no error is recorded.
    ''' </summary>
    Private Sub GetFromTsDanger()
        Dim objTsIMDG As TsIMDG
        objTsIMDG = New TsIMDG
        objTsIMDG.SetService(G_objService)
        If objTsIMDG.LoadFromDB(strUNCode) Then

            IMDGCode = objTsIMDG.IMDGCode
            FlashPoint = objTsIMDG.FlashPoint
            Package = objTsIMDG.PackingGrp
            EMS = objTsIMDG.EMS
            ClassCode = objTsIMDG.classOrDiv
            MFAGCode = objTsIMDG.MFAG
            ' Left caps the shipping name at 255 characters; shorter names pass through unchanged.
            ProperShpName = Left(objTsIMDG.ProperShpName, 255)
            MarinePollute = objTsIMDG.MarinePollute
            ProperShpNameC = objTsIMDG.Ibc_Provide
            SubsidiaryRisk = objTsIMDG.SubsidiaryRisk

        End If
    End Sub
End Class
