' Keeps one row of the WMSPalletDtl table in memory and writes it back through the G_objService
' given to SetService. Each row links a pallet to an inbound item and holds its in, out, allocated
' and package quantities. Property setters move a loaded object to DIRTY, and SaveToDB picks
' INSERT or UPDATE from that status, so a service must be set and the object loaded or filled
' before saving. After writes, derived totals are recomputed: CheckTotal rebuilds this row's
' allocated and shipped quantities from the outbound tables, then asks WMSPallet (and, on delete,
' WMSInItem) to refresh theirs. Splitting a row and allocating its stock to an outbound pre-order
' item both reuse this load, change and save cycle.
Imports ADODB
Imports CalvoBex
Imports AWSvcMain

Public Class WMSPalletDtl
    Inherits SysBaseCargo
#Region " Private 变量 "
    ' 对象状态
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.SS_OS_NEW
    ' 对象的错误信息
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Database key: -1 after ClearData or CopyFromDB and set from DB_GetInsertID after an insert,
    ''' so a value below 0 means the object has no row yet.
    ''' </summary>
    Private lPalletDtlID As Integer 'PalletDtl 编码 
    Private lPalletID As Integer 'Pallet 编码 
    Private lInItemID As Integer 'InItem 编码 
    Private lInPreItemID As Integer '入库出库通知项msterID
    ''' <summary>
    ''' Pieces placed on the pallet. SubCheckInsert treats PalletInCount minus OutPcsQty as stock
    ''' still on hand, and MakeAllocate treats PalletInCount minus AllocateQty as free to allocate.
    ''' </summary>
    Private cPalletInCount As Decimal 'PalletInCount 
    ''' <summary>
    ''' Package count kept beside the pieces; the split methods derive it for the new row through
    ''' SubCvtPcsToPkg and subtract it from the source.
    ''' </summary>
    Private cPackageQty As Decimal

    ''' <summary>
    ''' Rewritten by CheckTotal as the sum of WMSOutItem.OutItemQty for this row, so a value set
    ''' here lasts only until the next update.
    ''' </summary>
    Private cOutPcsQty As Decimal 'OutPcsQty 
    Private cOutPkgQty As Decimal '出库件数
    Private lFreezeFlag As Integer 'FreezeFlag 
    Private dtFreezeDate As Date 'FreezeDate 
    Private strFreezePersonNo As String 'FreezePersonNo 
    ''' <summary>
    ''' Rewritten by CheckTotal as the sum of WMSOutPreItemDtl.PreItemDtlQty rows whose
    ''' PrePalletDtlID points at this row.
    ''' </summary>
    Private cAllocateQty As Decimal 'AllocateQty 
    Private dtMakingDate As Date 'MakingDate 
    Private dtLatestDate As Date 'LatestDate 
    Private lPalletDtlStatus As Integer 'PalletDtlStatus 
    Private strPalletDtlCode As String 'PalletDtlCode 
    Private strPalletDtlSubCode As String 'PalletDtlSubCode 
    Private lMortgageID As Integer '质押
    ''' <summary>
    ''' Set by the split methods to the PalletDtlID the quantity was taken from; ClearData sets it
    ''' to -1.
    ''' </summary>
    Private lPalletDtlFromID As Integer
    Private cMortUnitPrice As Decimal
    ''' <summary>
    ''' ClearData starts this at 1, unlike the other numeric fields, which start at 0 or -1.
    ''' </summary>
    Private cMortRate As Decimal
    Private strPalletDtlNote As String 'PalletDtlNote 

#End Region
#Region " 构造函数 "
    ''' <summary>
    ''' A new object starts in NEW status with the ClearData defaults, so its first SaveToDB inserts
    ''' a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
#End Region
#Region " Public 属性 "
    ''' <summary>
    ''' Service
    ''' 数据对象和数据处理的服务对象
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is stored only when its connection is open; on False any service set earlier
        ' is kept.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return (True)
        Else
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' ObjectStatus
    ''' 对象的状态值
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return (lObjStatus)
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' This setter bypasses ChangeObjStatus, so a caller can force any status, for example
            ' NEW to make the next SaveToDB insert.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' ErrorMessage
    ''' 当上一个方法返回 false 时，该属性可以读取错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return (strErrorMsg)
        End Get
    End Property
    ''' <summary>
    ''' 设定或返回对象的ID编码，新增时为0
    ''' </summary>
    Public Property PalletDtlID() As Integer
        Get
            Return (lPalletDtlID)
        End Get
        Set(ByVal value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so changing only
            ' the ID leaves the status unchanged and SaveToDB writes nothing.
            lPalletDtlID = value
        End Set
    End Property

    ''' <summary>
    ''' PalletID
    ''' </summary>
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal value As Integer)
            ' Every data setter follows this pattern. Only a real change calls ChangeObjStatus, so
            ' assigning the same value keeps a LOADED object LOADED, and SaveToDB then skips the
            ' write.
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' InItemID
    ''' </summary>
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal value As Integer)
            If lInItemID <> value Then
                lInItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' PalletInCount
    ''' </summary>
    Public Property PalletInCount() As Decimal
        Get
            Return cPalletInCount
        End Get
        Set(ByVal value As Decimal)
            If cPalletInCount <> value Then
                cPalletInCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' OutPcsQty
    ''' </summary>
    Public Property OutPcsQty() As Decimal
        Get
            Return cOutPcsQty
        End Get
        Set(ByVal value As Decimal)
            If cOutPcsQty <> value Then
                cOutPcsQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPkgQty() As Decimal
        Get
            Return cOutPkgQty
        End Get
        Set(ByVal value As Decimal)
            If cOutPkgQty <> value Then
                cOutPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' PackageQty
    ''' </summary>
    Public Property PackageQty() As Decimal
        Get
            Return cPackageQty
        End Get
        Set(ByVal value As Decimal)
            If cPackageQty <> value Then
                cPackageQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FreezeFlag
    ''' </summary>
    Public Property FreezeFlag() As Integer
        Get
            Return lFreezeFlag
        End Get
        Set(ByVal value As Integer)
            If lFreezeFlag <> value Then
                lFreezeFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FreezeDate
    ''' </summary>
    Public Property FreezeDate() As Date
        Get
            Return dtFreezeDate
        End Get
        Set(ByVal value As Date)
            If dtFreezeDate <> value Then
                dtFreezeDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FreezePersonNo
    ''' </summary>
    Public Property FreezePersonNo() As String
        Get
            Return strFreezePersonNo
        End Get
        Set(ByVal value As String)
            If strFreezePersonNo <> value Then
                strFreezePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' AllocateQty
    ''' </summary>
    Public Property AllocateQty() As Decimal
        Get
            Return cAllocateQty
        End Get
        Set(ByVal value As Decimal)
            If cAllocateQty <> value Then
                cAllocateQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPreItemID() As Integer
        Get
            Return lInPreItemID
        End Get
        Set(ByVal value As Integer)
            If lInPreItemID <> value Then
                lInPreItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' MakingDate
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' LatestDate
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' PalletDtlStatus
    ''' </summary>
    Public Property PalletDtlStatus() As Integer
        Get
            Return lPalletDtlStatus
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlStatus <> value Then
                lPalletDtlStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' PalletDtlCode
    ''' </summary>
    Public Property PalletDtlCode() As String
        Get
            Return strPalletDtlCode
        End Get
        Set(ByVal value As String)
            If strPalletDtlCode <> value Then
                strPalletDtlCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' PalletDtlSubCode
    ''' </summary>
    Public Property PalletDtlSubCode() As String
        Get
            Return strPalletDtlSubCode
        End Get
        Set(ByVal value As String)
            If strPalletDtlSubCode <> value Then
                strPalletDtlSubCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageID() As Integer
        Get
            Return lMortgageID
        End Get
        Set(ByVal value As Integer)
            If lMortgageID <> value Then
                lMortgageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlFromID() As Integer
        Get
            Return lPalletDtlFromID
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlFromID <> value Then
                lPalletDtlFromID = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MortUnitPrice() As Decimal
        Get
            Return cMortUnitPrice
        End Get
        Set(ByVal value As Decimal)
            If cMortUnitPrice <> value Then
                cMortUnitPrice = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MortRate() As Decimal
        Get
            Return cMortRate
        End Get
        Set(ByVal value As Decimal)
            If cMortRate <> value Then
                cMortRate = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' PalletDtlNote
    ''' </summary>
    Public Property PalletDtlNote() As String
        Get
            Return strPalletDtlNote
        End Get
        Set(ByVal value As String)
            If strPalletDtlNote <> value Then
                strPalletDtlNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region
#Region " Public 方法 "
    ''' <summary>
    ''' LoadFromDB
    ''' 从数据库中复制指定的数据到本对象
    ''' </summary>
    ''' <param name="lKey">指定的PalletDtlID主键</param>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        On Error GoTo L1
        ' 检查输入的主键值
        If lKey < 0 Then
            ' An omitted key (-1) reloads the object's own key. If that is negative too, for
            ' example after ClearData, the method returns False without setting ErrorMessage.
            lKey = lPalletDtlID
        End If
        If lKey < 0 Then
            Return (False)
        End If
        bRet = False
        ' LoadDataFromDB fills the fields but not the key, so lPalletDtlID is set only after a
        ' successful read.
        If G_objService.DB_IsConnect() Then
            ' 读入数据
            If LoadDataFromDB(lKey) Then
                ' 成功
                lPalletDtlID = lKey
                bRet = True
            Else
                ' 发生错误
                GoTo L1
            End If
        Else
            ' 没有数据库联接
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful read marks the object LOADED; from here the setters move it to DIRTY
        ' on change.
        lObjStatus = SysConst.SysObjStatusConstants.SS_OS_LOADED
        Return (bRet)
' On any failure ClearData resets every field, so a failed reload also discards unsaved edits. The
' error text is appended to whatever strErrorMsg already holds.
L1:
        ' 清空属性
        ClearData()
        ' 设定错误信息
        strErrorMsg += ErrorToString()
        Return (False)
    End Function
    ''' <summary>
    ''' CopyFromDB
    ''' 从服务器中复制数据到本对象中
    ''' </summary>
    ''' <param name="lKey">指定的PalletDtlID主键</param>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 检查输入的主键值
        If lKey < 0 Then lKey = lPalletDtlID
        ' Loads the row and then detaches it: ID -1 and status NEW make the next SaveToDB insert a
        ' new row carrying the same values.
        If lKey < 0 Then Return (False)

        ' If the same row is already loaded, its fields are reused; the ID drops to -1 and the status
        ' is switched to NEW.
        If lKey = lPalletDtlID And lObjStatus = SysConst.SysObjStatusConstants.SS_OS_LOADED Then
            '如果已经读出来了就不再重新读
            lPalletDtlID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SS_OS_NEW
            Return (True)
        End If
        ' On a failed load the object has already been cleared by LoadFromDB, and False is
        ' returned.
        If LoadFromDB(lKey) Then
            ' 成功
            lPalletDtlID = -1
            ' 将对象状态设定为复制
            lObjStatus = SysConst.SysObjStatusConstants.SS_OS_NEW
            Return (True)
        Else
            ' 发生错误
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' SaveToDB
    ''' 将数据保存到数据库
    ''' </summary>
    ''' <param name="lType">控制保存时是否调用检查函数，-1缺省，检查，1、2不检查</param>
    Public Function SaveToDB(Optional ByVal lType As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bRet As Boolean
        ' lType 1 skips both the insert check and the final pallet refresh, and 2 skips only the
        ' insert check. Any other value, including the default, runs both.
        On Error GoTo L2

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SS_OS_NEW
                    ' 新增状态
                    dtMakingDate = Now()
                    dtLatestDate = Now()

                    If lType = 1 Then
                    ElseIf lType = 2 Then
                    Else
                        If Not (SubCheckInsert()) Then
                            Return (False)
                        End If
                    End If
                    ' 调用Insert语句
                    strSQL = GetInsertSQL()
                    ' 获得编码
                    lPalletDtlID = G_objService.DB_GetInsertID(strSQL)
                    If lPalletDtlID > 0 Then
                        ' 更新当前对象的状态
                        lObjStatus = SysConst.SysObjStatusConstants.SS_OS_LOADED
                        bRet = True
                    Else
                        ' 发生错误
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysConst.SysObjStatusConstants.SS_OS_DIRTY
                    ' 已修改的状态
                    dtLatestDate = Now()
                    If lType = 2 Then
                    End If
                    If Not (SubCheckUpdate()) Then
                        Return (False)
                    End If
                    ' 调用Update语句
                    strSQL = GetUpdateSQL()
                    ' After the UPDATE, CheckTotal recomputes AllocateQty, OutPcsQty and OutPkgQty
                    ' in the database from the outbound tables. Those three columns therefore end
                    ' up with the summed values rather than what this object sent, and the
                    ' in-memory fields are not reloaded.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        CheckTotal(lPalletDtlID)
                        lObjStatus = SysConst.SysObjStatusConstants.SS_OS_LOADED
                        bRet = True
                    Else
                        ' 发生错误
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing has changed since loading, so nothing is written, but the pallet refresh
                ' below still runs.
                Case SysConst.SysObjStatusConstants.SS_OS_LOADED
                    bRet = True
                ' DELETED and any other status are rejected with an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            ' 没有数据库联接
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        ' The pallet's totals are refreshed from this row's PalletID after any successful branch,
        ' unless lType is 1.
        If lType = 1 Then
        Else
            Dim oPallet As New WMSPallet()
            oPallet.SetService(G_objService)
            oPallet.CheckTotal(lPalletID)
        End If
        Return (bRet)
L2:
        ' 设定错误信息
        strErrorMsg += ErrorToString()
        Return (False)
    End Function
    ''' <summary>
    ''' Delete
    ''' 删除数据库中指定主键的数据
    ''' </summary>
    ''' <param name="lKey">指定的主键</param>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        ' 检查输入的主键值
        If lKey < 0 Then
            ' An omitted key deletes this object's own row; a key that stays negative gives the
            ' '请输入编号' message.
            lKey = lPalletDtlID
        End If
        If lKey < 0 Then
            ' 输入参数有错误
            strErrorMsg = "请输入编号!"
            Return (False)
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            '联接数据库
            Dim oMyPalletDtl As New WMSPalletDtl()
            oMyPalletDtl.SetService(G_objService)
            ' If the row cannot be loaded, nothing is deleted and the function returns False, yet
            ' this object is still cleared below.
            If oMyPalletDtl.LoadFromDB(lKey) Then
                ' SubCheckDelete refuses rows that are already allocated or that have linked
                ' WMSInItemDtl rows.
                If Not (SubCheckDelete(lKey)) Then
                    Return (False)
                End If
                ' 调用Delete语句
                strSQL = "Delete From WMSPalletDtl Where PalletDtlID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL) Then
                    ' 执行成功
                    lObjStatus = SysConst.SysObjStatusConstants.SS_OS_NEW
                    Delete = True

                    ' When system value 21100 is above 0, a pallet left with no detail rows is
                    ' deleted as well.
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21100)) > 0 Then
                        Dim oPalletDtlRs As Recordset = G_objService.DB_ExecSelectSQL("Select PalletDtlID From WMSPalletDtl Where PalletID=" & oMyPalletDtl.PalletID)
                        If oPalletDtlRs.EOF Then
                            Dim oPallet As New WMSPallet()
                            oPallet.SetService(G_objService)
                            oPallet.Delete(oMyPalletDtl.PalletID)
                        End If
                    End If


                    ' Totals are recomputed from the copy loaded before deletion and the deletion
                    ' is then logged; both run after the row, and possibly its pallet, are gone.
                    SubCheckTotal(oMyPalletDtl)
                    SubMakeLogDelete(oMyPalletDtl)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                Delete = True
            End If
        Else
            ' 没有数据库联接
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 清空对象
        ClearData()
        Return (Delete)
L1:
        ' 设定错误信息
        strErrorMsg += ErrorToString()
        Return (False)
    End Function
#End Region
#Region " Friend 方法 "
    ''' <summary>
    ''' LoadDataFromDB
    ''' 将指定的数据读入本对象中
    ''' </summary>
    ''' <param name="lKey">指定的主键</param>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rdRecordSet As Recordset

        On Error GoTo L0

        ' 读入指定的数据        
        rdRecordSet = G_objService.DB_ExecSelectSQL("Select * From WMSPalletDtl Where PalletDtlID = " & lKey)
        ' Only the first matching row is read. EOF means the key does not exist, and False is
        ' returned without any error text.
        If rdRecordSet.EOF Then
            rdRecordSet.Close()
            Return (False)
        End If
        ' The result is set to True before the fields are copied. An error during the copy jumps
        ' to L0 and returns False with the fields partly filled, which LoadFromDB then clears.
        LoadDataFromDB = True
        With rdRecordSet
            ' Each column goes through the service's SB_MyVal, DB_MyDate or SB_MyTrim conversion,
            ' according to whether the field is numeric, a date or a string.
            lPalletID = G_objService.SB_MyVal(.Fields("PalletID").Value)
            lInItemID = G_objService.SB_MyVal(.Fields("InItemID").Value)
            lInPreItemID = G_objService.SB_MyVal(.Fields("InPreItemID").Value)

            cPalletInCount = G_objService.SB_MyVal(.Fields("PalletInCount").Value)

            cOutPcsQty = G_objService.SB_MyVal(.Fields("OutPcsQty").Value)
            cOutPkgQty = G_objService.SB_MyVal(.Fields("OutPkgQty").Value)
            cPackageQty = G_objService.SB_MyVal(.Fields("PackageQty").Value)
            lFreezeFlag = G_objService.SB_MyVal(.Fields("FreezeFlag").Value)
            dtFreezeDate = G_objService.DB_MyDate(.Fields("FreezeDate").Value)
            strFreezePersonNo = G_objService.SB_MyTrim(.Fields("FreezePersonNo").Value)
            cAllocateQty = G_objService.SB_MyVal(.Fields("AllocateQty").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)
            lPalletDtlStatus = G_objService.SB_MyVal(.Fields("PalletDtlStatus").Value)
            strPalletDtlCode = G_objService.SB_MyTrim(.Fields("PalletDtlCode").Value)
            strPalletDtlSubCode = G_objService.SB_MyTrim(.Fields("PalletDtlSubCode").Value)
            lMortgageID = G_objService.SB_MyVal(.Fields("MortgageID").Value)
            lPalletDtlFromID = G_objService.SB_MyVal(.Fields("PalletDtlFromID").Value)


            cMortUnitPrice = G_objService.SB_MyVal(.Fields("MortUnitPrice").Value)
            cMortRate = G_objService.SB_MyVal(.Fields("MortRate").Value)
            strPalletDtlNote = G_objService.SB_MyTrim(.Fields("PalletDtlNote").Value)
        End With
        rdRecordSet.Close()

        Return (LoadDataFromDB)
L0:
        strErrorMsg += ErrorToString()
        ' The recordset is closed only if it exists and is still open, because the error may have
        ' come from the query itself.
        If Not rdRecordSet Is Nothing AndAlso rdRecordSet.State = ADODB.ObjectStateEnum.adStateOpen Then rdRecordSet.Close()
        Return (False)
    End Function
    ''' <summary>
    ''' GetUpdateSQL
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        ' Builds the UPDATE by concatenation from the current fields. Strings pass through
        ' SB_FormatSQLString inside quotes, dates are formatted yyyy-MM-dd HH:mm:ss, and numbers
        ' are appended as they are. Every column but the key is written, so the whole row is
        ' overwritten.
        Dim strSQL As String
        strSQL = "Update WMSPalletDtl Set "
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "PalletInCount=" & cPalletInCount & ","

        strSQL = strSQL & "OutPcsQty=" & cOutPcsQty & ","
        strSQL = strSQL & "OutPkgQty=" & cOutPkgQty & ","
        strSQL = strSQL & "PackageQty=" & cPackageQty & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FreezeFlag=" & lFreezeFlag & ","
        strSQL = strSQL & "FreezeDate='" & Format(dtFreezeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FreezePersonNo='" & G_objService.SB_FormatSQLString(strFreezePersonNo) & "',"
        strSQL = strSQL & "AllocateQty=" & cAllocateQty & ","
        strSQL = strSQL & "InPreItemID=" & lInPreItemID & ","
        strSQL = strSQL & "PalletDtlStatus=" & lPalletDtlStatus & ","
        strSQL = strSQL & "PalletDtlCode='" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL = strSQL & "PalletDtlSubCode='" & G_objService.SB_FormatSQLString(strPalletDtlSubCode) & "',"
        strSQL = strSQL & "MortgageID=" & lMortgageID & ","
        strSQL = strSQL & "PalletDtlFromID=" & lPalletDtlFromID & ","
        strSQL = strSQL & "MortUnitPrice=" & cMortUnitPrice & ","
        strSQL = strSQL & "MortRate=" & cMortRate & ","
        strSQL = strSQL & "PalletDtlNote='" & G_objService.SB_FormatSQLString(strPalletDtlNote) & "'"

        ' The key comes from lPalletDtlID; with -1 the UPDATE matches no row.
        strSQL = strSQL & " Where PalletDtlID=" & lPalletDtlID
        Return (strSQL)
    End Function
    ''' <summary>
    ''' GetInsertSQL
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order, with 21 entries each. A
        ' new field must be added to both lists, to GetUpdateSQL and to LoadDataFromDB.
        strSQL = "Insert Into WMSPalletDtl ("

        ' PalletDtlID is left out, so the database assigns it and DB_GetInsertID returns it.
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "PalletInCount,"
        strSQL = strSQL & "OutPcsQty,"
        strSQL = strSQL & "OutPkgQty,"
        strSQL = strSQL & "PackageQty,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "FreezeFlag,"
        strSQL = strSQL & "FreezeDate,"
        strSQL = strSQL & "FreezePersonNo,"
        strSQL = strSQL & "AllocateQty,"
        strSQL = strSQL & "InPreItemID,"
        strSQL = strSQL & "PalletDtlStatus,"
        strSQL = strSQL & "PalletDtlCode,"
        strSQL = strSQL & "PalletDtlSubCode,"
        strSQL = strSQL & "MortgageID,"
        strSQL = strSQL & "PalletDtlFromID,"
        strSQL = strSQL & "MortUnitPrice,"
        strSQL = strSQL & "MortRate,"
        strSQL = strSQL & "PalletDtlNote"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & cPalletInCount & ","
        strSQL = strSQL & cOutPcsQty & ","
        strSQL = strSQL & cOutPkgQty & ","
        strSQL = strSQL & cPackageQty & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lFreezeFlag & ","
        strSQL = strSQL & "'" & Format(dtFreezeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFreezePersonNo) & "',"
        strSQL = strSQL & cAllocateQty & ","
        strSQL = strSQL & lInPreItemID & ","
        strSQL = strSQL & lPalletDtlStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlSubCode) & "',"
        strSQL = strSQL & lMortgageID & ","
        strSQL = strSQL & lPalletDtlFromID & ","
        strSQL = strSQL & cMortUnitPrice & ","
        strSQL = strSQL & cMortRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPalletDtlNote) & "'"

        strSQL = strSQL & ")"

        Return (strSQL)
    End Function

    ''' <summary>
    ''' ClearData
    ''' 清空所有的属性
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets everything to the defaults of a new row: links -1 meaning none, quantities 0,
        ' FreezeDate 1900-01-01, both timestamps now, MortRate 1, and status NEW so the next save
        ' inserts.
        lObjStatus = SysConst.SysObjStatusConstants.SS_OS_NEW

        lPalletDtlID = -1
        lPalletID = -1
        lInItemID = -1

        cPalletInCount = 0

        cOutPcsQty = 0
        cOutPkgQty = 0
        cPackageQty = 0

        lFreezeFlag = 0
        dtFreezeDate = CDate("1900-01-01")
        strFreezePersonNo = ""
        cAllocateQty = 0
        lInPreItemID = -1
        dtMakingDate = Now()
        dtLatestDate = Now()
        lPalletDtlStatus = 0
        strPalletDtlCode = ""
        strPalletDtlSubCode = ""
        lMortgageID = -1
        lPalletDtlFromID = -1
        cMortUnitPrice = 0
        cMortRate = 1
        strPalletDtlNote = ""
    End Sub
    ''' <summary>
    ''' 设置默认新增值
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' 改变对象状态
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Only LOADED moves to DIRTY. A NEW object stays NEW so it is still inserted, and DIRTY
        ' and DELETED are kept as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SS_OS_NEW
                ' 新增状态
            Case SysConst.SysObjStatusConstants.SS_OS_DIRTY
                ' 脏数据状态
            Case SysConst.SysObjStatusConstants.SS_OS_LOADED
                ' 已经载入的状态
                lObjStatus = SysConst.SysObjStatusConstants.SS_OS_DIRTY
            Case SysConst.SysObjStatusConstants.SS_OS_DELETED
                ' 已经删除的状态
        End Select
    End Sub
    ''' <summary>
    ''' SubCheckInsert
    ''' </summary>
    Private Function SubCheckInsert() As Boolean
        ' Checks the target location before a new row is inserted. If the pallet cannot be loaded
        ' or has no LocationNo, the check passes.
        Dim oPallet As New WMSPallet()
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(lPalletID) Then
            If oPallet.LocationNo <> "" Then
                Dim oLoc As New MTLocation
                oLoc.SetService(G_objService)
                If oLoc.LoadFromDB(oPallet.LocationNo) Then
                    ' With MixCargoFlag 0, every item still on hand at the location (PalletInCount
                    ' minus OutPcsQty above 0) must share the new item's cargo, code and style
                    ' numbers. Example: the location holds cargo A and the new row is cargo B, so
                    ' A is found and the insert is rejected. An empty location returns no rows and
                    ' passes.
                    If oLoc.MixCargoFlag = 0 Then
                        Dim oMyItem As New WMSInItem
                        oMyItem.SetService(G_objService)
                        If oMyItem.LoadFromDB(lInItemID) Then
                            Dim iRs As Recordset
                            iRs = G_objService.DB_ExecSelectSQL("Select distinct InItemCargoNo,InItemCodeNo,InItemStyleNo  from WMSPalletDtl,WMSPallet,WMSInItem Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID " & _
                                " and  PalletInCount-WMSPalletDtl.OutPcsQty>0 and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(oPallet.LocationNo) & "' ")
                            Do While Not iRs.EOF
                                If oMyItem.InItemCargoNo <> G_objService.SB_MyTrim(iRs("InItemCargoNo").Value) Or _
                                    oMyItem.InItemCodeNo <> G_objService.SB_MyTrim(iRs("InItemCodeNo").Value) Or _
                                    oMyItem.InItemStyleNo <> G_objService.SB_MyTrim(iRs("InItemStyleNo").Value) Then
                                    strErrorMsg = "所填库位不允许混储"
                                    Return (False)
                                End If
                                iRs.MoveNext()
                            Loop
                        End If
                    End If
                End If
                ' With MixOrderFlag 0, the first customer code found for the new item is compared
                ' with the customer of each order that still has stock at the location. Any
                ' different customer rejects the insert; if no customer is found for the item,
                ' this check is skipped.
                If oLoc.MixOrderFlag = 0 Then
                    Dim iRs, iRs1 As Recordset
                    iRs = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode  from WMSInItem,WMSInMain Where  WMSInItem.InMainID=WMSInMain.InMainID and  InItemID='" & lInItemID & "' ")
                    If Not iRs.EOF Then
                        iRs1 = G_objService.DB_ExecSelectSQL("Select distinct CustomerCode  from WMSPalletDtl,WMSPallet,WMSInItem,WMSInMain Where WMSPallet.PalletID=WMSPalletDtl.PalletID and WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSInItem.InMainID=WMSInMain.InMainID  " & _
                        " and  PalletInCount-WMSPalletDtl.OutPcsQty>0   and  WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(oPallet.LocationNo) & "' ")
                        Do While Not iRs1.EOF
                            If iRs("CustomerCode").Value <> iRs1("CustomerCode").Value Then
                                strErrorMsg = "所填库位不允许混批"
                                Return (False)
                            End If
                            iRs1.MoveNext()
                        Loop
                    End If
                End If
            End If
        End If
        Return (True)
    End Function
    ''' <summary>
    ''' SubCheckUpdate
    ''' </summary>
    Private Function SubCheckUpdate() As Boolean
        ' Always passes, so updates are never blocked here.
        Return (True)
    End Function
    ''' <summary>
    ''' SubCheckDelete
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        ' A row cannot be deleted while any outbound pre-allocation detail, joined through its
        ' WMSOutPreItem and WMSOutPreMain, points at it, or while any WMSInItemDtl row is linked
        ' to it. Each case sets its own message.
        Dim iRs As Recordset
        Dim strSQL As String
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem ,WMSOutPreMain where WMSOutPreItemDtl.OutPreItemID =WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreItemDtl.PrePalletDtlID=" & lKey
        iRs = G_objService.DB_ExecSelectSQL(strSQL)
        If Not iRs.EOF Then
            iRs.Close()
            strErrorMsg = "此托盘货物已配货，不可删除!"
            Return (False)
        End If
        iRs.Close()
        strSQL = "Select ItemDtlID From WMSInItemDtl Where PalletDtlID=" & lKey
        iRs = G_objService.DB_ExecSelectSQL(strSQL)
        If Not iRs.EOF Then
            iRs.Close()
            strErrorMsg = "此托盘货物下已有条码信息，不可删除!"
            Return (False)
        End If
        iRs.Close()
        Return (True)
    End Function
    ''' <summary>
    ''' CheckTotal
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' Loading a separate object first confirms that the row exists and supplies its PalletID.
        ' The update does not use this instance's fields, so any instance with a service set can
        ' call it.
        Dim iPalletDtlID As New WMSPalletDtl()
        iPalletDtlID.SetService(G_objService)
        If iPalletDtlID.LoadFromDB(lKeyID) Then
            Dim strSQL As String
            ' One UPDATE recomputes three columns with correlated subqueries, each joined to its
            ' parent rows, and ISNULL gives 0 when nothing matches. Example: two WMSOutItem rows
            ' of 30 and 20 pieces for this detail give OutPcsQty 50.
            strSQL = "Update WMSPalletDtl Set AllocateQty=(Select ISNULL(SUM(PreItemDtlQty),0) AS AllocateQty From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID))," & _
            "OutPcsQty=(Select ISNULL(SUM(OutItemQty),0)  AS OutQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And (WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID))," & _
            "OutPkgQty=(Select ISNULL(SUM(OutPackageQty),0)  AS OutPkgQty From WMSOutItem,WMSOutMain Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And (WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID))"
            strSQL = strSQL & " Where WMSPalletDtl.PalletDtlID=" & lKeyID

            G_objService.DB_ExecUpdateSQL(strSQL)

            ' Pallet totals follow only when the row has a pallet; ClearData leaves -1 there.
            If iPalletDtlID.PalletID > 0 Then
                Dim oPallet As New WMSPallet()
                oPallet.SetService(G_objService)
                oPallet.CheckTotal(iPalletDtlID.PalletID)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 拆分PalletDtl
    ''' </summary>
    ''' <param name="oPalletDtlInit">源PalletDtl</param>
    ''' <param name="oPalletDtlDest">目标PalletDtl</param>
    ''' <param name="bCheckItemDtl">是否[检查计算明细]</param>
    ''' <returns></returns>
    Friend Function MakePalletDtlSeperate(oPalletDtlInit As WMSPalletDtl, oPalletDtlDest As WMSPalletDtl, lSepQty As Decimal, Optional bCheckItemDtl As Boolean = True) As Boolean
        '检查初始PalletDtl
        If oPalletDtlInit.ObjStatus <> SysConst.SysObjStatusConstants.SS_OS_LOADED Then
            ' The source must be LOADED so that its key and quantities match the database; after
            ' the setters below, its SaveToDB becomes an UPDATE.
            strErrorMsg = "来源PalletDtl必须是已装载数据状态!"
            Return False
        End If

        Dim ItemDtlCheck As String = ""
        Dim bHasItemDtl As Boolean = False
        ' When the item's InItemBarCodeQty is above 0, its WMSInItemDtl rows are subject to the
        ' extra rules below.
        Dim iInItemRs As Recordset = G_objService.DB_ExecSelectSQL("Select InItemBarCodeQty From WMSInItem Where InItemID=" & oPalletDtlInit.InItemID)
        If Not iInItemRs.EOF Then
            If G_objService.SB_MyVal(iInItemRs("InItemBarCodeQty").Value) > 0 Then
                If bCheckItemDtl = True Then
                    ' With bCheckItemDtl the split must take the whole remaining quantity.
                    ' Example: 100 in and 0 out allows only lSepQty 100, so 40 is rejected.
                    ' bHasItemDtl then makes the detail rows move with the split.
                    If oPalletDtlInit.PalletInCount - oPalletDtlInit.OutPcsQty <> lSepQty Then
                        strErrorMsg = "不可部分拆分带序列号的货物!"
                        Return False
                    End If
                    bHasItemDtl = True

                End If
                ' For such items, any outbound quantity blocks the split whatever bCheckItemDtl
                ' says, so a row with 100 in and 20 out cannot be split even for 80.
                If oPalletDtlInit.OutPcsQty > 0 Then
                    Dim oMyItemDtlRs As Recordset
                    Dim strItemDtlSQL As String
                    strItemDtlSQL = "Select * From WMSInItemDtl Where PalletDtlID=" & oPalletDtlInit.PalletDtlID
                    oMyItemDtlRs = G_objService.DB_ExecSelectSQL(strItemDtlSQL)
                    Do While Not oMyItemDtlRs.EOF

                        oMyItemDtlRs.MoveNext()
                    Loop
                    strErrorMsg = "已经部分出库，不可以拆分!"
                    Return (False)
                End If
            End If
        End If

        ' The destination takes the source's item, links and attributes, but not PalletID,
        ' MortgageID or AllocateQty. Its pallet is whatever oPalletDtlDest already holds.
        oPalletDtlDest.InItemID = oPalletDtlInit.InItemID
        oPalletDtlDest.InPreItemID = oPalletDtlInit.InPreItemID
        oPalletDtlDest.PalletDtlFromID = oPalletDtlInit.PalletDtlID
        oPalletDtlDest.PalletInCount = lSepQty
        ' The package count for the split quantity comes from SubCvtPcsToPkg for the source item;
        ' a zero or negative quantity gives 0 packages.
        If lSepQty > 0 Then
            oPalletDtlDest.PackageQty = SubCvtPcsToPkg(G_objService, lSepQty, 0, oPalletDtlInit.InItemID)
        Else
            oPalletDtlDest.PackageQty = 0
        End If

        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.FreezeFlag = oPalletDtlInit.FreezeFlag
        oPalletDtlDest.FreezeDate = oPalletDtlInit.FreezeDate
        oPalletDtlDest.FreezePersonNo = oPalletDtlInit.FreezePersonNo
        oPalletDtlDest.PalletDtlStatus = oPalletDtlInit.PalletDtlStatus
        oPalletDtlDest.PalletDtlCode = oPalletDtlInit.PalletDtlCode
        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.MakingDate = Now()
        oPalletDtlDest.LatestDate = Now()


        oPalletDtlDest.MortUnitPrice = oPalletDtlInit.MortUnitPrice
        oPalletDtlDest.MortRate = oPalletDtlInit.MortRate
        oPalletDtlDest.PalletDtlNote = oPalletDtlInit.PalletDtlNote
        ' The destination is saved first, so its new PalletDtlID exists before the detail rows
        ' move to it; its SaveToDB also refreshes its pallet totals.
        If oPalletDtlDest.SaveToDB() Then
            If bHasItemDtl = True Then
                ' Only detail rows with quantity left (DtlQty minus DtlOutQty above 0) move to the
                ' new row.
                Dim strSQL As String = "Update WMSInItemDtl Set PalletDtlID=" & oPalletDtlDest.PalletDtlID & " Where (DtlQty-DtlOutQty)>0 And PalletDtlID=" & oPalletDtlInit.PalletDtlID
                G_objService.DB_ExecUpdateSQL(strSQL)
            End If
            ' The source loses the same pieces and packages. Example: 100 pieces in 10 packages,
            ' with 40 converted to 4 packages, leaves 60 pieces and 6 packages. Its save then runs
            ' CheckTotal and the pallet refresh.
            oPalletDtlInit.PalletInCount = oPalletDtlInit.PalletInCount - lSepQty
            oPalletDtlInit.PackageQty = oPalletDtlInit.PackageQty - oPalletDtlDest.PackageQty
            If Not (oPalletDtlInit.SaveToDB()) Then
                strErrorMsg = "PalletDtl修改保存错误！" & oPalletDtlInit.ErrorMessage
                Return (False)
            End If
            Return (True)
        Else
            strErrorMsg = "PalletDtl新增保存错误！" & oPalletDtlDest.ErrorMessage
            Return (False)
        End If
    End Function
    ''' <summary>
    ''' 拆分PalletDtl,不处理ItemDtl
    ''' </summary>
    ''' <param name="oPalletDtlInit">源PalletDtl</param>
    ''' <param name="oPalletDtlDest">目标PalletDtl</param>
    ''' <returns></returns>
    Friend Function MakePalletDtlSeperateWithoutItemDtl(oPalletDtlInit As WMSPalletDtl, oPalletDtlDest As WMSPalletDtl, lSepQty As Decimal) As Boolean
        '检查初始PalletDtl
        If oPalletDtlInit.ObjStatus <> SysConst.SysObjStatusConstants.SS_OS_LOADED Then
            ' Same split as MakePalletDtlSeperate but with no barcode checks and no WMSInItemDtl
            ' moves, so rows whose item has barcode details or outbound quantity can still be
            ' split.
            strErrorMsg = "来源PalletDtl必须是已装载数据状态!"
            Return False
        End If

        oPalletDtlDest.InItemID = oPalletDtlInit.InItemID
        oPalletDtlDest.InPreItemID = oPalletDtlInit.InPreItemID
        oPalletDtlDest.PalletDtlFromID = oPalletDtlInit.PalletDtlID
        oPalletDtlDest.PalletInCount = lSepQty
        If lSepQty > 0 Then
            oPalletDtlDest.PackageQty = SubCvtPcsToPkg(G_objService, lSepQty, 0, oPalletDtlInit.InItemID)
        Else
            oPalletDtlDest.PackageQty = 0
        End If

        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.FreezeFlag = oPalletDtlInit.FreezeFlag
        oPalletDtlDest.FreezeDate = oPalletDtlInit.FreezeDate
        oPalletDtlDest.FreezePersonNo = oPalletDtlInit.FreezePersonNo
        oPalletDtlDest.PalletDtlStatus = oPalletDtlInit.PalletDtlStatus
        oPalletDtlDest.PalletDtlCode = oPalletDtlInit.PalletDtlCode
        oPalletDtlDest.PalletDtlSubCode = oPalletDtlInit.PalletDtlSubCode
        oPalletDtlDest.MakingDate = Now()
        oPalletDtlDest.LatestDate = Now()


        oPalletDtlDest.MortUnitPrice = oPalletDtlInit.MortUnitPrice
        oPalletDtlDest.MortRate = oPalletDtlInit.MortRate
        oPalletDtlDest.PalletDtlNote = oPalletDtlInit.PalletDtlNote
        ' The destination is inserted first; then the source is reduced by the same pieces and the
        ' destination's package count, and saved.
        If oPalletDtlDest.SaveToDB() Then
            oPalletDtlInit.PalletInCount = oPalletDtlInit.PalletInCount - lSepQty
            oPalletDtlInit.PackageQty = oPalletDtlInit.PackageQty - oPalletDtlDest.PackageQty
            If Not (oPalletDtlInit.SaveToDB()) Then
                strErrorMsg = "PalletDtl修改保存错误！" & oPalletDtlInit.ErrorMessage
                Return (False)
            End If
            Return (True)
        Else
            strErrorMsg = "PalletDtl新增保存错误！" & oPalletDtlDest.ErrorMessage
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' Allocates lQty pieces of one pallet detail to an outbound pre-order item. It returns the
    ''' WMSOutPreItemDtl key on success and -1 when a check, load or save fails. It returns 0 when
    ''' the record is saved but the item-detail allocation fails; ErrorMessage gives the reason.
    ''' </summary>
    Friend Function MakeAllocate(ByVal lMyPalletDtlID As Integer, ByVal lMyOutPreItemID As Integer, lQty As Decimal, lFromPlanePltDtlID As Integer, bAlloccateInItemDtl As Boolean) As Integer
        Dim oPallet As New WMSPallet()
        oPallet.SetService(G_objService)
        Dim oPalletDtl As New WMSPalletDtl()
        oPalletDtl.SetService(G_objService)

        Dim oMyOutPreItemDtl As New WMSOutPreItemDtl()
        oMyOutPreItemDtl.SetService(G_objService)
        Dim oMyOutPreItem As New WMSOutPreItem()
        oMyOutPreItem.SetService(G_objService)

        ' Totals are refreshed first, so AllocateQty includes every existing allocation before the
        ' limit check.
        If lMyPalletDtlID > 0 Then
            oPalletDtl.CheckTotal(lMyPalletDtlID)
        End If
        '装入
        If oPalletDtl.LoadFromDB(lMyPalletDtlID) Then
            ' The free quantity is PalletInCount minus AllocateQty; outbound pieces are not
            ' subtracted. Example: 100 in with 30 allocated allows up to 70, so a request for 80
            ' returns -1.
            If lQty > (oPalletDtl.PalletInCount - oPalletDtl.AllocateQty) Then
                strErrorMsg = "PalletDtl配货数量" & lQty & "不能大于可配货数量" & (oPalletDtl.PalletInCount - oPalletDtl.AllocateQty)
                Return (-1)
            Else
                oPallet.LoadFromDB(oPalletDtl.PalletID)
            End If
            Dim lOutPreItemDtlID As Integer
            oMyOutPreItem.LoadFromDB(lMyOutPreItemID)
            ' An existing allocation from this pallet detail to the same pre-order item is
            ' extended rather than duplicated.
            lOutPreItemDtlID = SubGetOutPreItemDtl(lMyOutPreItemID, lMyPalletDtlID)
            If lOutPreItemDtlID < 1 Then
                oMyOutPreItemDtl.InItemID = oPalletDtl.InItemID
                oMyOutPreItemDtl.OutPreItemID = lMyOutPreItemID
                oMyOutPreItemDtl.PreItemDtlQty = lQty
                ' Packages are rounded up to whole packages. Example: 25 pieces at 10 per package
                ' give 25 Mod 10 = 5, so Int(2.5)+1 = 3; 20 pieces give exactly 2.
                If lQty Mod oMyOutPreItem.OutPreQtyPerPackage = 0 Then
                    oMyOutPreItemDtl.PreItemDtlPkgQty = lQty / oMyOutPreItem.OutPreQtyPerPackage
                Else
                    oMyOutPreItemDtl.PreItemDtlPkgQty = Int(lQty / oMyOutPreItem.OutPreQtyPerPackage) + 1
                End If
                oMyOutPreItemDtl.PrePalletDtlID = lMyPalletDtlID
                oMyOutPreItemDtl.PreItemType = 0
                oMyOutPreItemDtl.PreLocationNo = oPallet.LocationNo
                oMyOutPreItemDtl.PreLocationQty = 0
                oMyOutPreItemDtl.PreFromID = lFromPlanePltDtlID
                If oMyOutPreItemDtl.SaveToDB() Then
                    ' Recomputes AllocateQty at once, so the new allocation counts against this
                    ' pallet detail for the next call.
                    oPalletDtl.CheckTotal(lMyPalletDtlID)
                    ' Item-detail allocation runs after the record is saved, so on failure the
                    ' method returns 0 with the allocation already stored.
                    If bAlloccateInItemDtl Then
                        If Not (SubAllocItemDtl(G_objService, oMyOutPreItemDtl.OutPreItemDtlID, oMyOutPreItemDtl.PrePalletDtlID, lQty, strErrorMsg)) Then
                            Return (0)
                        End If
                    End If
                    Return (oMyOutPreItemDtl.OutPreItemDtlID)
                Else
                    strErrorMsg = "OutPreItemDtl新增保存错误！" & oMyOutPreItemDtl.ErrorMessage
                    Return (-1)
                End If
            Else
                If oMyOutPreItemDtl.LoadFromDB(lOutPreItemDtlID) Then
                    ' The new quantity is added to the existing one, and the package count is
                    ' recomputed from the total. Example: 25 existing plus 10, at 10 per package,
                    ' gives 35 pieces and 4 packages.
                    oMyOutPreItemDtl.PreItemDtlQty = oMyOutPreItemDtl.PreItemDtlQty + lQty
                    If oMyOutPreItemDtl.PreItemDtlQty Mod oMyOutPreItem.OutPreQtyPerPackage = 0 Then
                        oMyOutPreItemDtl.PreItemDtlPkgQty = oMyOutPreItemDtl.PreItemDtlQty / oMyOutPreItem.OutPreQtyPerPackage
                    Else
                        oMyOutPreItemDtl.PreItemDtlPkgQty = Int(oMyOutPreItemDtl.PreItemDtlQty / oMyOutPreItem.OutPreQtyPerPackage) + 1
                    End If
                    If Not (oMyOutPreItemDtl.SaveToDB()) Then
                        strErrorMsg = "OutPreItemDtl修改保存错误！" & oMyOutPreItemDtl.ErrorMessage
                        Return (-1)
                    End If
                    If bAlloccateInItemDtl Then
                        If Not (SubAllocItemDtl(G_objService, lOutPreItemDtlID, oMyOutPreItemDtl.PrePalletDtlID, lQty, strErrorMsg)) Then
                            Return (0)
                        End If
                    End If
                    Return (lOutPreItemDtlID)
                Else
                    strErrorMsg = "OutPreItemDtl修改保存错误！" & oMyOutPreItemDtl.ErrorMessage
                    Return (-1)
                End If
            End If
        Else
            strErrorMsg = "装载PalletDtl错误！PalletDtlID=" & lMyPalletDtlID
            Return (-1)
        End If
    End Function

    Private Sub SubMakeLogDelete(oPalletDtl As WMSPalletDtl)
        Dim strLog As String
        ' The log text records the key, links, quantities and freeze state from the copy loaded
        ' before deletion. The pallet is loaded only to pass its InMainID and PalletID to
        ' G_MakeLogWMS.
        strLog = "删除托盘货物明细(WMSPalletDtl) ID=(" & Trim(oPalletDtl.PalletDtlID) & "| PalletID=" & oPalletDtl.PalletID & "| InItemID=" & oPalletDtl.InItemID & ")"
        strLog = strLog & " 件数=" & oPalletDtl.PalletInCount & "| 已出库件数=" & oPalletDtl.OutPcsQty & "| 已配货件数=" & oPalletDtl.AllocateQty
        strLog = strLog & " 冻结=" & oPalletDtl.FreezeFlag & "," & Trim(oPalletDtl.FreezeDate) & "|"

        Dim oPallet As New WMSPallet()
        oPallet.SetService(G_objService)
        oPallet.LoadFromDB(oPalletDtl.PalletID)

        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_Pallet, strLog, -1, -1, oPallet.InMainID, -1, -1, oPallet.PalletID, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    Private Sub SubCheckTotal(oPalletDtl As WMSPalletDtl)
        ' Each parent total is refreshed only for a positive link; the -1 left by ClearData skips
        ' it.
        If oPalletDtl.PalletID > 0 Then
            Dim oPallet As New WMSPallet()
            oPallet.SetService(G_objService)
            oPallet.CheckTotal(oPalletDtl.PalletID)

        End If
        If oPalletDtl.InItemID > 0 Then
            Dim oItem As New WMSInItem()
            oItem.SetService(G_objService)
            oItem.CheckTotal(oPalletDtl.InItemID)
        End If
    End Sub
    Private Function SubGetOutPreItemDtl(ByVal lMyOutPreItemID As Integer, ByVal lMyPalletDtlID As Integer) As Integer
        Dim iRs As Recordset
        Dim strSQL As String

        ' Returns the first matching OutPreItemDtlID, or -1 when this pre-order item has no
        ' allocation from this pallet detail yet.
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID & " And PrePalletDtlID=" & lMyPalletDtlID
        iRs = G_objService.DB_ExecSelectSQL(strSQL)
        If Not iRs.EOF Then
            Return (G_objService.SB_MyVal(iRs("OutPreItemDtlID").Value))
        End If

        Return (-1)
    End Function
#End Region
End Class
