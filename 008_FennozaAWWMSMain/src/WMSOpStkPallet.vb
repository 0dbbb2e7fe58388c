' Keeps one row of the WMSOpStkPallet table in memory and tracks whether it is new, loaded or
' edited, so that SaveToDB knows whether to insert, update or do nothing. SetService must first
' hand over a connected G_objService, which every database call here goes through. LoadFromDB
' fills the fields through LoadDataFromDB and marks the object SB_LOADED. The property setters
' then move it to SB_CHANGED through ChangeObjStatus, and SaveToDB writes with GetInsertSQL or
' GetUpdateSQL. MakeStkPallet uses a second instance of the same class to write one row of pallet
' counts for each customer, warehouse and location class.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex

''' <summary>
''' Failures are reported as a False return plus the text in ErrorMessage, never by raising an error
''' to the caller.
''' </summary>
Public Class WMSOpStkPallet : Inherits SysBaseCargo
	'对象状态

    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.SB_NULL

	'错误信息
	Private strErrorMsg As String = ""

	'属性数据
	Private lStkPalletID As Integer ''序号 pk
	Private lPalletID As Integer ''托盘编号
	Private strLocationNo As String ''库位编号
	Private cPalletStkCount As Decimal ''托盘盘存数量
	Private cPalletInCount As Decimal ''托盘数量
	Private dtMakingDate As Date ''制单日期
	Private strMakingPersonNo As String ''制单人员
	Private dtBizDate As Date ''业务日期
    Private lPalletDtlID As Integer ''托盘明细号
    Private strCargoNo As String ''货物编号
    Private strCustomerNo As String ''客户编号
    Private lStkPalletType As Integer ''盘存类型
    Private strStkPalletNote As String ''盘存备注
    Private strWareHouseNo As String ''仓库名称
    Private lLocationStatus As Integer ''库位类别

    ''' <summary>
    ''' Through ClearData this starts with key -1, state SB_NULL and dates 1900-01-01, so a fresh
    ''' object is inserted on its first SaveToDB.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置业务服务提供者
    Public Function SetService(objSvc As SysServer) As Boolean

		' On a disconnected service the old G_objService stays in place and False comes back, so
		' callers must check the result before loading or saving.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		End If
		Return False

	End Function

	'对象状态
    Public Property ObjStatus As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(value As SysObjStatusConstants)
			' Assigns the state directly, without ChangeObjStatus. MakeStkPallet relies on this to
			' force SB_NULL, so each save becomes an insert.
			If lObjStatus <> value Then
				lObjStatus = value
			End If
		End Set
	End Property

	'错误信息
    Public ReadOnly Property ErrorMessage As String
		Get
			Return strErrorMsg
		End Get
	End Property

    Public Property StkPalletID As Integer
		Get
            Return lStkPalletID
		End Get
        Set(value As Integer)
            ' Changing the key does not mark the object changed, yet GetUpdateSQL uses it in its
            ' WHERE clause, so setting it picks which row the next update hits.
            lStkPalletID = value
        End Set
	End Property

    Public Property PalletID As Integer
        Get
            Return lPalletID
        End Get
        Set(value As Integer)

            ' The same guard is used by every data property below. Assigning an equal value leaves
            ' the state as it is. A different value calls ChangeObjStatus, which only moves
            ' SB_LOADED to SB_CHANGED.
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property LocationNo As String
        Get
            Return strLocationNo
        End Get
        Set(value As String)

            ' The VB string comparison treats Nothing and "" as equal, so replacing one with the
            ' other does not mark the object changed.
            If strLocationNo <> value Then
                strLocationNo = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property PalletStkCount As Decimal
        Get
            Return cPalletStkCount
        End Get
        Set(value As Decimal)

            If cPalletStkCount <> value Then
                cPalletStkCount = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property PalletInCount As Decimal
        Get
            Return cPalletInCount
        End Get
        Set(value As Decimal)

            If cPalletInCount <> value Then
                cPalletInCount = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)

            ' The comparison covers the time part too. Setting Now.Date over a stored midnight
            ' value of the same day counts as no change.
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)

            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property BizDate As Date
        Get
            Return dtBizDate
        End Get
        Set(value As Date)

            If dtBizDate <> value Then
                dtBizDate = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property PalletDtlID As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(value As Integer)

            If lPalletDtlID <> value Then
                lPalletDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNo As String
        Get
            Return strCargoNo
        End Get
        Set(value As String)

            If strCargoNo <> value Then
                strCargoNo = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property CustomerNo As String
        Get
            Return strCustomerNo
        End Get
        Set(value As String)

            If strCustomerNo <> value Then
                strCustomerNo = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property StkPalletType As Integer
        Get
            Return lStkPalletType
        End Get
        Set(value As Integer)

            If lStkPalletType <> value Then
                lStkPalletType = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property StkPalletNote As String
        Get
            Return strStkPalletNote
        End Get
        Set(value As String)

            If strStkPalletNote <> value Then
                strStkPalletNote = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property WareHouseNo As String
        Get
            Return strWareHouseNo
        End Get
        Set(value As String)

            If strWareHouseNo <> value Then
                strWareHouseNo = value
                ChangeObjStatus()
            End If
        End Set

    End Property
    Public Property LocationStatus As Integer
        Get
            Return lLocationStatus
        End Get
        Set(value As Integer)

            If lLocationStatus <> value Then
                lLocationStatus = value
                ChangeObjStatus()
            End If
        End Set

    End Property


    '从数据库中加载
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' With no argument the current key is used. After ClearData that key is -1, so the call
        ' returns False at once and leaves the error text alone.
        If lKey < 0 Then
            lKey = lStkPalletID
        End If
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lStkPalletID = lKey
                LoadFromDB = True
            Else
                ' A missing row also goes to L1. That path wipes every field and resets the state,
                ' so a failed load loses any data held before it.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The state is set only after LoadDataFromDB has written the backing fields directly.
        ' Because the setters are bypassed, a fresh load stays SB_LOADED and not SB_CHANGED.
        lObjStatus = SysObjStatusConstants.SB_LOADED

        Exit Function
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '拷贝数据 复制主键为空
	Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lStkPalletID
		End If
		If lKey < 0 Then
			Return False
		End If
		' Already loaded with this key: the key goes to -1 and the state to SB_NULL, with no reload.
		' The next SaveToDB then inserts a copy under a new key.
		If lKey = lStkPalletID And lObjStatus = SysObjStatusConstants.SB_LOADED Then
			lStkPalletID = -1
			lObjStatus = SysObjStatusConstants.SB_NULL
			Return True
		End If
		' If this load fails, its error path has already cleared the fields, and False is
		' returned. Example: CopyFromDB(7) loads row 7, then drops the key to -1, and the next
		' SaveToDB inserts a new row and stores the new key.
		If LoadFromDB(lKey) Then
			lStkPalletID = -1
			lObjStatus = SysObjStatusConstants.SB_NULL
			Return True
		End If
		Return False
	End Function

    '保存到数据库
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus

                Case SysObjStatusConstants.SB_NULL
                    strSQL = GetInsertSQL()
                    ' The database supplies the key. Any value of 0 or less is treated as a failed
                    ' insert, and the object stays SB_NULL while holding that value as its key.
                    lStkPalletID = G_objService.DB_GetInsertID(strSQL, False)
                    If lStkPalletID > 0 Then
                        lObjStatus = SysObjStatusConstants.SB_LOADED
                        SaveToDB = True

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.SB_CHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SB_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' No edits since the last load or save, so nothing is sent and the call still
                ' succeeds.
                Case SysObjStatusConstants.SB_LOADED
                    SaveToDB = True
                ' SB_APPROVED falls here, so an approved object cannot be written through this
                ' method.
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
        Return False

    End Function

    '从数据库中删除
    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strSQL As String
        ' An explicit key deletes that row, whatever row this object holds.
        If lKey < 0 Then
            lKey = lStkPalletID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From WMSOpStkPallet Where StkPalletID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Success resets this object even when lKey named another row, and the ClearData
                ' below then wipes its fields as well.
                lObjStatus = SysObjStatusConstants.SB_NULL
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
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '从数据库中加载数据

    Private Function LoadDataFromDB(lKey As Integer) As Boolean

        On Error GoTo L0
        Dim rsData As Recordset
        Dim strSQL As String
        ' The key is numeric and goes into the SQL text as it is.
        strSQL = "Select * From WMSOpStkPallet Where StkPalletID = " & lKey

        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row found returns False with no message added; LoadFromDB adds its own on that path.
        If rsData.EOF Then
            rsData.Close()
            Return False
        End If
        LoadDataFromDB = True

		' Every column is converted by a service helper and assigned to its backing field, so no
		' setter runs and the state is not touched here. The caller sets it afterwards.
		lStkPalletID = G_objService.SB_MyVal(rsData.Fields("StkPalletID").Value)
        lPalletID = G_objService.SB_MyVal(rsData.Fields("PalletID").Value)
        strLocationNo = G_objService.SB_MyTrim(rsData.Fields("LocationNo").Value)
        cPalletStkCount = G_objService.SB_MyVal(rsData.Fields("PalletStkCount").Value)
        cPalletInCount = G_objService.SB_MyVal(rsData.Fields("PalletInCount").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtBizDate = G_objService.DB_MyDate(rsData.Fields("BizDate").Value)
        lPalletDtlID = G_objService.SB_MyVal(rsData.Fields("PalletDtlID").Value)
        strCargoNo = G_objService.SB_MyTrim(rsData.Fields("CargoNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
        lStkPalletType = G_objService.SB_MyVal(rsData.Fields("StkPalletType").Value)
        strStkPalletNote = G_objService.SB_MyTrim(rsData.Fields("StkPalletNote").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
        lLocationStatus = G_objService.SB_MyVal(rsData.Fields("LocationStatus").Value)

        rsData.Close()
        Exit Function
L0:
        ' rsData may still be Nothing if the select itself raised the error, so it is checked
        ' before any close.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    '获取更新的SQL语句
    Friend Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Writes all 14 non-key columns whether or not they changed. Text goes through
        ' SB_FormatSQLString inside quotes, numbers are joined as they stand, and dates become
        ' quoted text. For example, the 1900-01-01 default becomes '1900-01-01 00:00:00'.
        strSQL = "Update WMSOpStkPallet Set "
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "PalletStkCount=" & cPalletStkCount & ","
        strSQL = strSQL & "PalletInCount=" & cPalletInCount & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "BizDate='" & Format(dtBizDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
        strSQL = strSQL & "CargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "StkPalletType=" & lStkPalletType & ","
        strSQL = strSQL & "StkPalletNote='" & G_objService.SB_FormatSQLString(strStkPalletNote) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "LocationStatus=" & lLocationStatus & ""
        ' The WHERE clause uses the current key. If the key is -1, which ClearData leaves after a
        ' reset, no row matches.
        strSQL = strSQL & " Where StkPalletID=" & lStkPalletID

        Return strSQL


    End Function

    '获取插入的SQL语句
    Friend Function GetInsertSQL() As String

        Dim strSQL As String

        ' StkPalletID is left out so that the database assigns it, and SaveToDB reads it back
        ' through DB_GetInsertID. The column list here and the value list below must stay in the
        ' same order.
        strSQL = "Insert Into WMSOpStkPallet ("
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "PalletStkCount,"
        strSQL = strSQL & "PalletInCount,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "BizDate,"
        strSQL = strSQL & "PalletDtlID,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "StkPalletType,"
        strSQL = strSQL & "StkPalletNote,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "LocationStatus"
        strSQL = strSQL & ") Values("
        ' The values follow the column order above one for one, with the same quoting rules as
        ' GetUpdateSQL.
        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & cPalletStkCount & ","
        strSQL = strSQL & cPalletInCount & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtBizDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lPalletDtlID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & lStkPalletType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkPalletNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & lLocationStatus & ""
        strSQL = strSQL & ")"

        Return strSQL

    End Function


    '清零数据
    Public Sub ClearData(Optional bCopy As Boolean = False)

        ' Resetting to SB_NULL means the next SaveToDB inserts, and the key of -1 makes LoadFromDB
        ' or Delete without an argument return False.
        lObjStatus = SysObjStatusConstants.SB_NULL

        lStkPalletID = -1 ''序号 pk
        ' Reference ids reset to -1 and quantities and types to 0, so an insert that never sets
        ' them stores these values.
        lPalletID = -1 ''托盘编号
        strLocationNo = "" ''库位编号
        cPalletStkCount = 0 ''托盘盘存数量
        cPalletInCount = 0 ''托盘数量
        dtMakingDate = CDate("1900-01-01") ''制单日期
        strMakingPersonNo = "" ''制单人员
        dtBizDate = CDate("1900-01-01") ''业务日期
        lPalletDtlID = -1 ''托盘明细号
        strCargoNo = "" ''货物编号
        strCustomerNo = "" ''客户编号
        lStkPalletType = 0 ''盘存类型
        strStkPalletNote = "" ''盘存备注
        strWareHouseNo = "" ''仓库名称
        lLocationStatus = 0 ''库位类别


    End Sub

    '赋缺省值
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only SB_LOADED moves, to SB_CHANGED. SB_NULL must stay as it is, so a new object is still
    ''' inserted, and SB_APPROVED is not reopened by edits.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变对象状态

        Select Case lObjStatus
            Case SysObjStatusConstants.SB_NULL
                Exit Sub
            Case SysObjStatusConstants.SB_CHANGED
                Exit Sub
            Case SysObjStatusConstants.SB_LOADED
                lObjStatus = SysObjStatusConstants.SB_CHANGED
            Case SysObjStatusConstants.SB_APPROVED
                Exit Sub
        End Select

    End Sub
    '制作每天库位中的托盘数量
    Public Function MakeStkPallet() As Boolean
        Dim i As Integer
        Dim strSQL As String
        Dim strInCustomerNo, strWareHouseNo As String
        Dim iLocationClass As Integer
        Dim rsData, rsData1 As ADODB.Recordset
        Dim iPalletIn As Integer
        MakeStkPallet = True
        ' One instance serves every group. Fields the loop never sets, such as PalletID,
        ' LocationNo, CargoNo and PalletInCount, keep their ClearData defaults in every inserted
        ' row.
        Dim objStkPallet As New WMSOpStkPallet

        objStkPallet.SetService(G_objService)
        strSQL = ""
        ' Counts distinct pallets that still hold stock (palletinCount minus OutPcsQty above 0),
        ' grouped by customer, warehouse and location class. Each result row becomes one
        ' WMSOpStkPallet row.
        strSQL = strSQL & "select Count(Distinct WMSPalletDtl.PalletID) AS PalletCount,InCustomerNo,WMSInMain.WareHouseNo,LocationClass from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain,MTLocation where WMSPalletDtl.PalletID=WMSPallet.PalletID "
        strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=WMSInMain.InItemID And WMSPallet.LocationNo=MTLocation.LocationNo "
        strSQL = strSQL & " And (WMSPalletDtl.palletinCount-WMSPalletDtl.OutPcsQty)>0"
        strSQL = strSQL & " Group by InCustomerNo,WMSInMain.WareHouseNo,LocationClass"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsData.EOF Then
            ' The loop runs RecordCount times, and the MoveNext at the end of each pass walks the
            ' groups in order.
            For i = 1 To rsData.RecordCount
                strInCustomerNo = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
                iLocationClass = G_objService.SB_MyVal(rsData.Fields("LocationClass").Value)
                objStkPallet.PalletStkCount = G_objService.SB_MyVal(rsData.Fields("PalletCount").Value)
                objStkPallet.CustomerNo = strInCustomerNo
                objStkPallet.WareHouseNo = strWareHouseNo
                objStkPallet.LocationStatus = iLocationClass
                objStkPallet.MakingPersonNo = "admin"
                objStkPallet.MakingDate = Now.Date
                objStkPallet.BizDate = Now.Date
                ' The previous pass left the object SB_LOADED with the last new key. Forcing
                ' SB_NULL makes this save insert another row and not overwrite that one.
                objStkPallet.ObjStatus = SysObjStatusConstants.SB_NULL
                ' The first failed insert stops the run and returns False. Rows inserted on
                ' earlier passes remain.
                If Not objStkPallet.SaveToDB Then
                    G_objService.Sys_WriteDebug("WMSOpStkPallet", "新增每日托盘库存数失败原因是：" & objStkPallet.ErrorMessage)
                    Return False
                Else
                    strSQL = ""
                    ' Counts distinct pallets in the same group whose WMSPallet.makingdate is
                    ' after midnight at the start of yesterday, with no remaining-stock filter.
                    ' Run on day D, that covers pallets made after D-1 00:00:00.
                    strSQL = strSQL & "select Count(distinct WMSPalletDtl.PalletID) from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain,MTLocation where WMSPalletDtl.PalletID=WMSPallet.PalletID "
                    strSQL = strSQL & " And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=WMSInMain.InItemID And WMSPallet.LocationNo=MTLocation.LocationNo "
                    strSQL = strSQL & " And LocationClass=" & iLocationClass
                    strSQL = strSQL & " And InCustomerNo='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "' And WMSInMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "' And WMSPallet.makingdate >'" & Format(Now.Date.AddDays(-1), "yyyy-MM-dd HH:mm:ss") & "'"
                    rsData1 = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not rsData1.EOF Then
                        ' The count column has no alias, so it is read by position.
                        iPalletIn = G_objService.SB_MyVal(rsData1.Fields(0).Value)
                        ' This update matches LocationStatus, MakingDate of yesterday,
                        ' CustomerNo and warehouse. The result of the update is not checked.
                        G_objService.DB_ExecUpdateSQL("update WMSOpStkPallet set PalletInCount=" & iPalletIn & " where  LocationStatus=" & iLocationClass & " And  MakingDate='" & Format(Now.Date.AddDays(-1), "yyyy-MM-dd HH:mm:ss") & "' And CustomerNo='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "' And WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'", False)
                    End If
                End If
                rsData.MoveNext()
            Next
        End If
        ' Also returns True when the first query found no groups and nothing was written.
        Return True
    End Function

End Class
