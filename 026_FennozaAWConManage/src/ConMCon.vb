' Maps one row of the ConMCon table to an in-memory object that is loaded, inserted, updated and
' deleted through SQL text sent over the shared G_objService connection. The field lObjStatus
' records whether the object is New, Modified or Saved. Property setters move it from Saved to
' Modified, and SaveToDB uses it to choose between an insert and an update. SetService must first
' supply a connected service, because every database method reads G_objService. Inserting also
' points the matching ConMTContainer row at the new ID, and Delete reverses that link. Failures
' return False and append their text to ErrorMessage.
Imports CalvoBex
Imports AWSvcMain

Public Class ConMCon

#Region "Variant Defines"

    ''' <summary>
    ''' Chooses the work SaveToDB does. ClearData and a successful Delete set it to New. A
    ''' successful load or save sets it to Saved. ChangeObjStatus only moves it from Saved to
    ''' Modified.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append ErrorToString() to this text rather than replace it, and ClearData does
    ''' not reset it, so it can still hold text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the loaded row. A value of -1 means no row is held: the object is new, copied or
    ''' cleared. SaveToDB fills it from the insert result.
    ''' </summary>
    Private lConMConID As Int32
    Private lImportID As Int32
    Private lImOPID As Int32
    Private lExportID As Int32
    Private lExOPID As Int32
    ''' <summary>
    ''' Together with lConStatusID, Delete reads this value. When it is positive, the ConMOperate
    ''' row with this ID is deleted in the same batch as this record.
    ''' </summary>
    Private lConOperateID As Int32
    Private lConStatusID As Int32
    Private strConConCode As String 		'集装箱管理序列(默认自动生成,能修改)  
    Private strContainerCode As String 		'箱号(默认自动生成,能修改)  
    Private strContainerTypeNo As String 		'箱型(默认自动生成,能修改)  
    Private lConConType As Int32
    Private lConStatusType As Int32
    Private strConConNote As String 		'备注  
    Private strMakingPersonNo As String 		'制单人  
    Private dtMakingDate As Date 		'制单时间  
    Private lOverFlag As Int32
    Private dtOverDate As Date 		'审核时间  
    Private strOverPersonNo As String 		'审核人  
    Private lFeeFlag As Int32
    Private dtFeeDate As Date 		'计费日要求改为自动计算,计算计费阶段时间,不自动改变  
    Private strFeePersonNo As String 		'计费人  
    Private dtLatestDate As Date 		'最后操作时间  
    Private strLatestPersonNo As String 		'最后操作人  
    Private strDepartmentNo As String 		'一个集装箱的流转过程均有一个部门来管理(本部门必须为物流部门)  
    Private lSelfFlag As Int32

#End Region

#Region "Function Defines"

#End Region

#Region "Operate With DB"

    ''' <summary>
    ''' Accepts the service only when it is already connected. Otherwise it returns False and leaves
    ''' G_objService as it was.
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
    ''' With no argument this reloads the current key. If both the argument and the held key are
    ''' negative, it returns False before touching any state. Every failure ends at L1, which wipes
    ''' all fields, so a failed reload also discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        On Error GoTo L1

        ' Example: LoadFromDB() on an object holding ID 15 reloads row 15. On a cleared object the
        ' key stays -1, so the next line returns False.
        If lKey < 0 Then lKey = lConMConID
        If lKey < 0 Then Return False


        LoadFromDB = False

        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) Then

                ' The key is recorded only after a successful read. The success path then marks
                ' the object Saved, because memory now matches the row.
                lConMConID = lKey
                LoadFromDB = True

            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.DB_IsSaved
        Exit Function

' Runtime errors reach L1 through On Error, and explicit failures reach it by GoTo. ClearData runs
' before the message is appended, because ClearData leaves strErrorMsg alone.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate of a row: the object ends in status New with ID -1, so the
    ''' next SaveToDB inserts a new row. SetFlowNo only fills an empty code, so the copy keeps the
    ''' source's ConConCode unless the caller clears it first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lConMConID
        If lKey < 0 Then Return False

        ' A copy of the record already held in memory is not read again. As on the reload path,
        ' lConMConID drops to -1 and the status flips to New; field values and ConConCode stay
        ' as they are.
        If lKey = lConMConID And lObjStatus = SysConst.SysObjStatusConstants.DB_IsSaved Then
            lConMConID = -1
            lObjStatus = SysConst.SysObjStatusConstants.DB_IsNew
            Return True
        End If

        ' If the load fails, LoadFromDB has already cleared every field, and the result is False.
        If Not LoadFromDB(lKey) Then Return False

        lConMConID = -1
        lObjStatus = SysConst.SysObjStatusConstants.DB_IsNew
        Return True


    End Function

    ''' <summary>
    ''' New inserts, Modified updates, and Saved sends nothing and returns True. Any other status,
    ''' such as DB_IsNewed, is an error. The status becomes Saved only on success, so a failed save
    ''' leaves it ready to try again.
    ''' </summary>
    Public Function SaveToDB() As Boolean


        On Error GoTo L1

        Dim strStatment As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus

                Case SysConst.SysObjStatusConstants.DB_IsNew

                    ' Runs before GetInsertSQL so that a generated ConConCode is included in the
                    ' inserted row.
                    SetFlowNo()

                    strStatment = GetInsertSQL()
                    ' The identity returned for the insert becomes this object's key. A value of 0
                    ' or less is treated as a failed insert.
                    lConMConID = G_objService.DB_GetInsertID(strStatment, False)
                    If lConMConID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.DB_IsSaved
                        SaveToDB = True
                        If lConMConID > 0 Then
                            ' The order matters. The container's current ConManageID is first kept
                            ' in PreConManageID and then replaced with the new ID. Example: a
                            ' container at 40 with new record 57 ends with Pre=40 and current=57,
                            ' and deleting 57 later restores 40.
                            strStatment = "Update ConMTContainer Set PreConManageID=ConManageID Where ContainerCode='" & Replace(strContainerCode, "'", "''") & "'"
                            G_objService.DB_ExecUpdateSQL(strStatment, False)
                            strStatment = "Update ConMTContainer Set ConManageID=" & lConMConID & " Where ContainerCode='" & Replace(strContainerCode, "'", "''") & "'"
                            G_objService.DB_ExecUpdateSQL(strStatment, False)
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.DB_IsModified

                    ' Every column is rewritten, not only the changed ones, for the row keyed by
                    ' lConMConID.
                    strStatment = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strStatment, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.DB_IsSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.DB_IsSaved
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

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' The record must be held in memory, because lConOperateID and lConStatusID come from it.
    ''' Example: an object holding saved row 12 runs Delete(12) directly, while Delete(30) first
    ''' loads row 30 and replaces the object's contents.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean


        On Error GoTo L1

        Dim strStatement As String

        If lKey < 0 Then lKey = lConMConID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        If lObjStatus = SysConst.SysObjStatusConstants.DB_IsSaved And lConMConID = lKey Then
            'OK,do
        Else
            ' Replaces whatever message LoadFromDB appended with a fixed one.
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "Load From DB Error!"
                Return False
            End If
        End If


        Delete = False

        If G_objService.DB_IsConnect Then

            ' All statements are joined with line breaks and sent in one DB_ExecUpdateSQL call:
            ' the main delete, the container link restore, the order link reset and the optional
            ' child deletes.
            strStatement = "Delete From ConMCon Where ConMConID= " & lKey & vbCrLf
            ' Undoes the link written by SaveToDB's insert path by restoring the ConManageID saved
            ' in PreConManageID.
            strStatement = strStatement + "Update ConMTContainer Set ConManageID=PreConManageID Where ConManageID= " & lKey & vbCrLf
            ' Order containers that referenced this record are set to -1, the value this class
            ' uses for no link.
            strStatement = strStatement + "Update SvcOrderContainer Set ConMConID=-1 Where ConMConID= " & lKey & vbCrLf
            If lConOperateID > 0 Then
                strStatement = strStatement & "Delete ConMOperate Where ConMOperateID=" & lConOperateID & vbCrLf
            End If
            If lConStatusID > 0 Then
                strStatement = strStatement & "Delete ConMStatus Where ConMStatusID=" & lConStatusID & vbCrLf
            End If

            If G_objService.DB_ExecUpdateSQL(strStatement, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.DB_IsNew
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

        ' Runs only after a successful delete, leaving the object empty with ID -1 and status New.
        ClearData()

        Exit Function

L1:

        strErrorMsg = strErrorMsg + ErrorToString()
        Return False


    End Function

    ''' <summary>
    ''' Copies one row's columns into the fields. It does not set lConMConID or lObjStatus;
    ''' LoadFromDB does that. If no row matches, it returns False with every field untouched. An
    ''' error partway through can leave fields half-filled until the caller's ClearData runs.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

        On Error GoTo L0

        Dim rsData As ADODB.Recordset

        ' Opens a recordset for the row whose ConMConID equals lKey.
        rsData = G_objService.DB_ExecSelectSQL("Select * From ConMCon Where ConMConID = " & lKey, False)

        ' When EOF is true at once, no row has this key.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Each column passes through a helper matched to its type before storage: SB_MyVal for
        ' numbers, SB_MyTrim for text, DB_MyDate for dates.
        lImportID = G_objService.SB_MyVal(rsData.Fields("ImportID").Value)
        lImOPID = G_objService.SB_MyVal(rsData.Fields("ImOPID").Value)
        lExportID = G_objService.SB_MyVal(rsData.Fields("ExportID").Value)
        lExOPID = G_objService.SB_MyVal(rsData.Fields("ExOPID").Value)
        lConOperateID = G_objService.SB_MyVal(rsData.Fields("ConOperateID").Value)
        lConStatusID = G_objService.SB_MyVal(rsData.Fields("ConStatusID").Value)
        strConConCode = G_objService.SB_MyTrim(rsData.Fields("ConConCode").Value)
        strContainerCode = G_objService.SB_MyTrim(rsData.Fields("ContainerCode").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
        lConConType = G_objService.SB_MyVal(rsData.Fields("ConConType").Value)
        lConStatusType = G_objService.SB_MyVal(rsData.Fields("ConStatusType").Value)
        strConConNote = G_objService.SB_MyTrim(rsData.Fields("ConConNote").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        lOverFlag = G_objService.SB_MyVal(rsData.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OverPersonNo").Value)
        lFeeFlag = G_objService.SB_MyVal(rsData.Fields("FeeFlag").Value)
        dtFeeDate = G_objService.DB_MyDate(rsData.Fields("FeeDate").Value)
        strFeePersonNo = G_objService.SB_MyTrim(rsData.Fields("FeePersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        lSelfFlag = G_objService.SB_MyVal(rsData.Fields("SelfFlag").Value)
        rsData.Close()

        Exit Function

L0:

        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed here only if it is still open, because an error may come before
        ' or after the normal Close.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False


    End Function

    ''' <summary>
    ''' Text values are trimmed and every single quote is doubled, so A'B is written as 'A''B'.
    ''' Dates are written in yyyy-MM-dd form, which drops the time of day on every save.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strStatment As String

        strStatment = "Update ConMCon Set "

        strStatment = strStatment + "ImportID=" & lImportID & ","
        strStatment = strStatment + "ImOPID=" & lImOPID & ","
        strStatment = strStatment + "ExportID=" & lExportID & ","
        strStatment = strStatment + "ExOPID=" & lExOPID & ","
        strStatment = strStatment + "ConOperateID=" & lConOperateID & ","
        strStatment = strStatment + "ConStatusID=" & lConStatusID & ","
        strStatment = strStatment + "ConConCode=" & "'" & Replace(G_objService.SB_MyTrim(strConConCode), "'", "''") & "'" & ","
        strStatment = strStatment + "ContainerCode=" & "'" & Replace(G_objService.SB_MyTrim(strContainerCode), "'", "''") & "'" & ","
        strStatment = strStatment + "ContainerTypeNo=" & "'" & Replace(G_objService.SB_MyTrim(strContainerTypeNo), "'", "''") & "'" & ","
        strStatment = strStatment + "ConConType=" & lConConType & ","
        strStatment = strStatment + "ConStatusType=" & lConStatusType & ","
        strStatment = strStatment + "ConConNote=" & "'" & Replace(G_objService.SB_MyTrim(strConConNote), "'", "''") & "'" & ","
        strStatment = strStatment + "MakingPersonNo=" & "'" & Replace(G_objService.SB_MyTrim(strMakingPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "MakingDate=" & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "OverFlag=" & lOverFlag & ","
        strStatment = strStatment + "OverDate=" & "'" & Format(dtOverDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "OverPersonNo=" & "'" & Replace(G_objService.SB_MyTrim(strOverPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "FeeFlag=" & lFeeFlag & ","
        strStatment = strStatment + "FeeDate=" & "'" & Format(dtFeeDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "FeePersonNo=" & "'" & Replace(G_objService.SB_MyTrim(strFeePersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "LatestDate=" & "'" & Format(dtLatestDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "LatestPersonNo=" & "'" & Replace(G_objService.SB_MyTrim(strLatestPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "DepartmentNo=" & "'" & Replace(G_objService.SB_MyTrim(strDepartmentNo), "'", "''") & "'" & ","
        strStatment = strStatment + "SelfFlag=" & lSelfFlag & ""

        ' The key comes from lConMConID, so the row changed is whichever key the object holds at
        ' save time.
        strStatment = strStatment + " Where ConMConID=" & lConMConID

        GetUpdateSQL = strStatment
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. A new column has to be added
    ''' to both lists, to GetUpdateSQL, to LoadDataFromDB and to ClearData. ConMConID is left out
    ''' because SaveToDB takes it from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strStatment As String

        strStatment = "Insert Into ConMCon ("

        strStatment = strStatment + "ImportID,"
        strStatment = strStatment + "ImOPID,"
        strStatment = strStatment + "ExportID,"
        strStatment = strStatment + "ExOPID,"
        strStatment = strStatment + "ConOperateID,"
        strStatment = strStatment + "ConStatusID,"
        strStatment = strStatment + "ConConCode,"
        strStatment = strStatment + "ContainerCode,"
        strStatment = strStatment + "ContainerTypeNo,"
        strStatment = strStatment + "ConConType,"
        strStatment = strStatment + "ConStatusType,"
        strStatment = strStatment + "ConConNote,"
        strStatment = strStatment + "MakingPersonNo,"
        strStatment = strStatment + "MakingDate,"
        strStatment = strStatment + "OverFlag,"
        strStatment = strStatment + "OverDate,"
        strStatment = strStatment + "OverPersonNo,"
        strStatment = strStatment + "FeeFlag,"
        strStatment = strStatment + "FeeDate,"
        strStatment = strStatment + "FeePersonNo,"
        strStatment = strStatment + "LatestDate,"
        strStatment = strStatment + "LatestPersonNo,"
        strStatment = strStatment + "DepartmentNo,"
        strStatment = strStatment + "SelfFlag"
        strStatment = strStatment + ") Values("

        strStatment = strStatment & lImportID & ","
        strStatment = strStatment & lImOPID & ","
        strStatment = strStatment & lExportID & ","
        strStatment = strStatment & lExOPID & ","
        strStatment = strStatment & lConOperateID & ","
        strStatment = strStatment & lConStatusID & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strConConCode), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strContainerCode), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strContainerTypeNo), "'", "''") & "'" & ","
        strStatment = strStatment & lConConType & ","
        strStatment = strStatment & lConStatusType & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strConConNote), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strMakingPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Format(dtMakingDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment & lOverFlag & ","
        strStatment = strStatment + "'" & Format(dtOverDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strOverPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment & lFeeFlag & ","
        strStatment = strStatment + "'" & Format(dtFeeDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strFeePersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Format(dtLatestDate, "yyyy-MM-dd") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strLatestPersonNo), "'", "''") & "'" & ","
        strStatment = strStatment + "'" & Replace(G_objService.SB_MyTrim(strDepartmentNo), "'", "''") & "'" & ","
        strStatment = strStatment & lSelfFlag & ""

        strStatment = strStatment + ")"

        GetInsertSQL = strStatment
    End Function

#End Region

#Region "Clear Object Data"

    ''' <summary>
    ''' Resets every field to empty values: IDs to -1, numbers to 0, strings to empty and dates to a
    ''' fixed placeholder. It also resets the key and the status to New, but it leaves strErrorMsg
    ''' untouched.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.DB_IsNew
        lConMConID = -1
        lImportID = -1
        lImOPID = -1
        lExportID = -1
        lExOPID = -1
        lConOperateID = -1
        lConStatusID = -1
        strConConCode = ""
        strContainerCode = ""
        strContainerTypeNo = ""
        lConConType = 0
        lConStatusType = 0
        strConConNote = ""
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        lFeeFlag = 0
        dtFeeDate = "1900-01-01"
        strFeePersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        strDepartmentNo = ""
        lSelfFlag = 0
    End Sub

    ''' <summary>
    ''' Used only by the constructor. A new object therefore starts with ID -1 and status New.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()


    End Sub

    ''' <summary>
    ''' Only Saved becomes Modified. A New object stays New, so edits made before the first save
    ''' still lead to an insert. Example: load row 5, set ImportID to a different value, and
    ''' SaveToDB then sends an update.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.DB_IsNew
            Case SysConst.SysObjStatusConstants.DB_IsModified
            Case SysConst.SysObjStatusConstants.DB_IsSaved
                lObjStatus = SysConst.SysObjStatusConstants.DB_IsModified
            Case SysConst.SysObjStatusConstants.DB_IsNewed
        End Select

    End Sub

    ''' <summary>
    ''' Fills ConConCode only when it is empty, so a code typed in by the user or carried over from
    ''' a copy is kept.
    ''' </summary>
    Private Sub SetFlowNo()
        If strConConCode.Length = 0 Then
            strConConCode = G_objService.FL_GenerateFlowNo(1200, "")
        End If

    End Sub

    Public Sub New()

        SetDefaultNew()
    End Sub

#End Region

#Region "Propertys"

    ''' <summary>
    ''' Lets a caller force a status, such as Modified to make SaveToDB rewrite the row. This
    ''' bypasses ChangeObjStatus.
    ''' </summary>
    Public Property objStatus() As SysConst.SysObjStatusConstants
        Get
            objStatus = lObjStatus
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

'设置主键
Public Property ConMConID() As Int32
Get
ConMConID = lConMConID
End Get
Set(ByVal Value As Int32)
' Unlike the other setters, this one does not call ChangeObjStatus, so changing the key does not
' mark the object as modified.
lConMConID = Value
End Set
End Property

Public Property ImportID() As Int32
Get
ImportID = lImportID
End Get
Set(ByVal Value As Int32)
' Each setter calls ChangeObjStatus only when the value really changes. Assigning the same value
' keeps the status Saved, and SaveToDB then sends nothing.
If lImportID<> Value Then
	lImportID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ImOPID() As Int32
Get
ImOPID = lImOPID
End Get
Set(ByVal Value As Int32)
If lImOPID<> Value Then
	lImOPID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ExportID() As Int32
Get
ExportID = lExportID
End Get
Set(ByVal Value As Int32)
If lExportID<> Value Then
	lExportID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ExOPID() As Int32
Get
ExOPID = lExOPID
End Get
Set(ByVal Value As Int32)
If lExOPID<> Value Then
	lExOPID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConOperateID() As Int32
Get
ConOperateID = lConOperateID
End Get
Set(ByVal Value As Int32)
If lConOperateID<> Value Then
	lConOperateID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConStatusID() As Int32
Get
ConStatusID = lConStatusID
End Get
Set(ByVal Value As Int32)
If lConStatusID<> Value Then
	lConStatusID = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConConCode() As String
Get
ConConCode = strConConCode
End Get
Set(ByVal Value As String)
' Setting this to an empty string on a new object makes SetFlowNo generate a code during the next
' insert.
If strConConCode<> Value Then
	strConConCode = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ContainerCode() As String
Get
ContainerCode = strContainerCode
End Get
Set(ByVal Value As String)
' SaveToDB uses this value to find the ConMTContainer row only on the insert path. Changing it on
' a saved record updates this row but does not repoint any container.
If strContainerCode<> Value Then
	strContainerCode = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ContainerTypeNo() As String
Get
ContainerTypeNo = strContainerTypeNo
End Get
Set(ByVal Value As String)
If strContainerTypeNo<> Value Then
	strContainerTypeNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConConType() As Int32
Get
ConConType = lConConType
End Get
Set(ByVal Value As Int32)
If lConConType<> Value Then
	lConConType = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConStatusType() As Int32
Get
ConStatusType = lConStatusType
End Get
Set(ByVal Value As Int32)
If lConStatusType<> Value Then
	lConStatusType = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property ConConNote() As String
Get
ConConNote = strConConNote
End Get
Set(ByVal Value As String)
If strConConNote<> Value Then
	strConConNote = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property MakingPersonNo() As String
Get
MakingPersonNo = strMakingPersonNo
End Get
Set(ByVal Value As String)
If strMakingPersonNo<> Value Then
	strMakingPersonNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property MakingDate() As Date
Get
MakingDate = dtMakingDate
End Get
Set(ByVal Value As Date)
' Only the date part survives a save, because both SQL builders format this value as yyyy-MM-dd.
If dtMakingDate<> Value Then
	dtMakingDate = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property OverFlag() As Int32
Get
OverFlag = lOverFlag
End Get
Set(ByVal Value As Int32)
If lOverFlag<> Value Then
	lOverFlag = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property OverDate() As Date
Get
OverDate = dtOverDate
End Get
Set(ByVal Value As Date)
If dtOverDate<> Value Then
	dtOverDate = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property OverPersonNo() As String
Get
OverPersonNo = strOverPersonNo
End Get
Set(ByVal Value As String)
If strOverPersonNo<> Value Then
	strOverPersonNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property FeeFlag() As Int32
Get
FeeFlag = lFeeFlag
End Get
Set(ByVal Value As Int32)
If lFeeFlag<> Value Then
	lFeeFlag = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property FeeDate() As Date
Get
FeeDate = dtFeeDate
End Get
Set(ByVal Value As Date)
If dtFeeDate<> Value Then
	dtFeeDate = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property FeePersonNo() As String
Get
FeePersonNo = strFeePersonNo
End Get
Set(ByVal Value As String)
If strFeePersonNo<> Value Then
	strFeePersonNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property LatestDate() As Date
Get
LatestDate = dtLatestDate
End Get
Set(ByVal Value As Date)
If dtLatestDate<> Value Then
	dtLatestDate = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property LatestPersonNo() As String
Get
LatestPersonNo = strLatestPersonNo
End Get
Set(ByVal Value As String)
If strLatestPersonNo<> Value Then
	strLatestPersonNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property DepartmentNo() As String
Get
DepartmentNo = strDepartmentNo
End Get
Set(ByVal Value As String)
' This class runs no check on the value. It is trimmed and stored as given.
If strDepartmentNo<> Value Then
	strDepartmentNo = Value
	ChangeObjStatus()
End If
End Set
End Property

Public Property SelfFlag() As Int32
Get
SelfFlag = lSelfFlag
End Get
Set(ByVal Value As Int32)
' Written last in both the insert and the update column lists. Any column added after it needs a
' comma inserted before it.
If lSelfFlag<> Value Then
	lSelfFlag = Value
	ChangeObjStatus()
End If
End Set
End Property

#End Region

End Class
