' Holds one row of the OMSCusOrder table, keyed by OMSOrderID, in private fields and moves it to
' and from the database through the service object that SetService stores in G_objService, which
' must succeed before any load, save or delete. An object status drives the SQL choice: a new or
' cleared object is osEmpty and SaveToDB inserts it, a loaded one is osLoaded and is updated, and
' a saved one is osSaved and is skipped. Property setters move osSaved back to osLoaded when a
' value really changes, so edits made after a save are written on the next SaveToDB. LoadFromDB,
' CopyFromDB and Delete fall back to the current key when no key is passed.
Imports CalvoBex
Public Class OMSCusOrder
    Inherits SysBaseCargo


    ''' <summary>
    ''' SaveToDB reads this to choose between INSERT, UPDATE and no write; apart from the ObjStatus
    ''' setter, ChangeObjStatus is the only step that moves osSaved back to osLoaded.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants  ' 对象的状态
    ''' <summary>
    ''' Text of the last failure from SaveToDB or Delete; nothing here clears it, so after a later
    ''' successful call it may still describe an earlier failure.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' -1 means no database row; SaveToDB fills it from the insert, and the WHERE clauses of the
    ''' update and the delete use it.
    ''' </summary>
    Private lOMSOrderID As Int32 'OMS客户订单ID
    Private lOMSLSOrderID As Int32 'OMS接口订单编号
    Private strPOSONO As String 'P/O SO NO
    Private dtMakingDate As DateTime 'Making Date
    Private strMakingPersonNo As String 'Making Person No
    Private strCustomerNo As String '客户编号
    Private dtLatestDate As DateTime 'Latest Date
    Private strLatestPersonNo As String 'Latest Person No
    Private strContactor As String '连络人
    Private strTel As String '电话
    Private strFAX As String 'FAX
    Private strMail As String 'E-mail
    Private strLodportNo As String '装货地
    Private strDevportNo As String '交货地
    Private lCargoType As Int32 '货物类别
    Private strContractCode As String '契约条件
    Private strSalesNo As String '做单人
    Private strDepNo As String '总经办
    Private strRemarks As String '备注
    Private lTotalCount As Int32 'Total Count
    ''' <summary>
    ''' TotalWeight and TolWeight are separate columns with separate fields; nothing here computes
    ''' one from the other.
    ''' </summary>
    Private cTotalWeight As Decimal 'Total Weight
    Private dtPayDate As DateTime '付款期
    Private dtExpDevDate As DateTime '客户希望DEV日
    Private dtActDevDate As DateTime '运输比定DEV日
    Private lPaymentType As Int32 '付款方式
    Private lServiceType As Int32 '服务类型
    Private lGoodsType As Int32 '商品类别
    Private strShpAddress As String '出货地址
    Private lTolPakQty As Int32 'TOTAL PACKAGE Ｑty
    Private cTolWeight As Decimal 'TOTAL KG
    Private lTolGoodsQty As Int32 'TOTAL GOODS Q’TY
    Private cTolAmount As Decimal 'TOTAL GOODS AMT
    Private lSupplyType As Int32 '供货方式
    Private strTradeCountryNo As String '贸易国
    Private strContactorNo As String '连络人编号
    Private strCustomNo As String '供货商客户管理编号
    Private strContactor1 As String '供货商连络人
    Private strTel1 As String '供货商电话
    Private strFax1 As String '供货商Fax
    Private strMail1 As String '供货商E-MAIL
    Private strSupplyNo As String '供货地
    Private strContactorNo1 As String '供货地連絡人編號
    Private strDelivAddress As String '供货地地址
    Private strDelivAgentNo As String '供货地代理店
    ''' <summary>
    ''' ClearData sets this to -1, the same default as OMSLSOrderID.
    ''' </summary>
    Private lOMSLSIDs As Int32 'OMS运输订单编号串


#Region "说明接口方法"


    ''' <summary>
    ''' Starts every new object cleared, with status osEmpty and key -1, so its first SaveToDB
    ''' inserts a row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when its DB_IsConnect is True; otherwise returns False and keeps
    ''' whatever service was stored before. Every load, save and delete in this class goes through
    ''' G_objService, so this call must succeed first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


#End Region


#Region "属性接口"

    ''' <summary>
    ''' Assigns the status directly, with none of the transitions that ChangeObjStatus or the
    ''' database methods apply. For example, setting osLoaded on an object whose key is -1 makes
    ''' SaveToDB issue an UPDATE that matches OMSOrderID =-1.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal _value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The comparison only skips a redundant assignment; no status change or other side
            ' effect follows.
            If lObjStatus <> _value Then
                lObjStatus = _value
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadFromDB and CopyFromDB report failure only through their return value and leave this text
    ''' as it was.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters, this one skips ChangeObjStatus. Changing only the key of an
    ''' osSaved object leaves it osSaved, so SaveToDB writes nothing; on an osLoaded object, the
    ''' next UPDATE targets the new key.
    ''' </summary>
    Public Property OMSOrderID() As Int32
        Get
            Return lOMSOrderID
        End Get
        Set(ByVal _value As Int32)
            lOMSOrderID = _value
        End Set
    End Property

    ''' <summary>
    ''' Every setter from here on follows the same rule: the field and the status change only when
    ''' the new value differs. Reassigning the value already held after a save therefore keeps
    ''' osSaved, and SaveToDB stays a no-op.
    ''' </summary>
    Public Property OMSLSOrderID() As Int32
        Get
            Return lOMSLSOrderID
        End Get
        Set(ByVal _value As Int32)
            If lOMSLSOrderID <> _value Then
                lOMSLSOrderID = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property POSONO() As String
        Get
            Return strPOSONO
        End Get
        Set(ByVal _value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to a field
            ' that holds "" changes neither the field nor the status.
            If strPOSONO <> _value Then
                strPOSONO = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal _value As DateTime)
            ' DateTime values compare by exact ticks, so a value that differs only in its seconds
            ' still counts as a change.
            If dtMakingDate <> _value Then
                dtMakingDate = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal _value As String)
            If strMakingPersonNo <> _value Then
                strMakingPersonNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal _value As String)
            If strCustomerNo <> _value Then
                strCustomerNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As DateTime
        Get
            Return dtLatestDate
        End Get
        Set(ByVal _value As DateTime)
            If dtLatestDate <> _value Then
                dtLatestDate = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal _value As String)
            If strLatestPersonNo <> _value Then
                strLatestPersonNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal _value As String)
            If strContactor <> _value Then
                strContactor = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal _value As String)
            If strTel <> _value Then
                strTel = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FAX() As String
        Get
            Return strFAX
        End Get
        Set(ByVal _value As String)
            If strFAX <> _value Then
                strFAX = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail() As String
        Get
            Return strMail
        End Get
        Set(ByVal _value As String)
            If strMail <> _value Then
                strMail = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LodportNo() As String
        Get
            Return strLodportNo
        End Get
        Set(ByVal _value As String)
            If strLodportNo <> _value Then
                strLodportNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DevportNo() As String
        Get
            Return strDevportNo
        End Get
        Set(ByVal _value As String)
            If strDevportNo <> _value Then
                strDevportNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoType() As Int32
        Get
            Return lCargoType
        End Get
        Set(ByVal _value As Int32)
            If lCargoType <> _value Then
                lCargoType = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal _value As String)
            If strContractCode <> _value Then
                strContractCode = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal _value As String)
            If strSalesNo <> _value Then
                strSalesNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepNo() As String
        Get
            Return strDepNo
        End Get
        Set(ByVal _value As String)
            If strDepNo <> _value Then
                strDepNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Remarks() As String
        Get
            Return strRemarks
        End Get
        Set(ByVal _value As String)
            If strRemarks <> _value Then
                strRemarks = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalCount() As Int32
        Get
            Return lTotalCount
        End Get
        Set(ByVal _value As Int32)
            If lTotalCount <> _value Then
                lTotalCount = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalWeight() As Decimal
        Get
            Return cTotalWeight
        End Get
        Set(ByVal _value As Decimal)
            ' Decimal equality ignores trailing zeros: setting 1.50 while 1.5 is held counts as no
            ' change and leaves the status alone.
            If cTotalWeight <> _value Then
                cTotalWeight = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayDate() As DateTime
        Get
            Return dtPayDate
        End Get
        Set(ByVal _value As DateTime)
            If dtPayDate <> _value Then
                dtPayDate = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpDevDate() As DateTime
        Get
            Return dtExpDevDate
        End Get
        Set(ByVal _value As DateTime)
            If dtExpDevDate <> _value Then
                dtExpDevDate = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ActDevDate() As DateTime
        Get
            Return dtActDevDate
        End Get
        Set(ByVal _value As DateTime)
            If dtActDevDate <> _value Then
                dtActDevDate = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PaymentType() As Int32
        Get
            Return lPaymentType
        End Get
        Set(ByVal _value As Int32)
            If lPaymentType <> _value Then
                lPaymentType = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ServiceType() As Int32
        Get
            Return lServiceType
        End Get
        Set(ByVal _value As Int32)
            If lServiceType <> _value Then
                lServiceType = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodsType() As Int32
        Get
            Return lGoodsType
        End Get
        Set(ByVal _value As Int32)
            If lGoodsType <> _value Then
                lGoodsType = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShpAddress() As String
        Get
            Return strShpAddress
        End Get
        Set(ByVal _value As String)
            If strShpAddress <> _value Then
                strShpAddress = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TolPakQty() As Int32
        Get
            Return lTolPakQty
        End Get
        Set(ByVal _value As Int32)
            If lTolPakQty <> _value Then
                lTolPakQty = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TolWeight() As Decimal
        Get
            Return cTolWeight
        End Get
        Set(ByVal _value As Decimal)
            If cTolWeight <> _value Then
                cTolWeight = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TolGoodsQty() As Int32
        Get
            Return lTolGoodsQty
        End Get
        Set(ByVal _value As Int32)
            If lTolGoodsQty <> _value Then
                lTolGoodsQty = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TolAmount() As Decimal
        Get
            Return cTolAmount
        End Get
        Set(ByVal _value As Decimal)
            If cTolAmount <> _value Then
                cTolAmount = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SupplyType() As Int32
        Get
            Return lSupplyType
        End Get
        Set(ByVal _value As Int32)
            If lSupplyType <> _value Then
                lSupplyType = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeCountryNo() As String
        Get
            Return strTradeCountryNo
        End Get
        Set(ByVal _value As String)
            If strTradeCountryNo <> _value Then
                strTradeCountryNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactorNo() As String
        Get
            Return strContactorNo
        End Get
        Set(ByVal _value As String)
            If strContactorNo <> _value Then
                strContactorNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNo() As String
        Get
            Return strCustomNo
        End Get
        Set(ByVal _value As String)
            If strCustomNo <> _value Then
                strCustomNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor1() As String
        Get
            Return strContactor1
        End Get
        Set(ByVal _value As String)
            If strContactor1 <> _value Then
                strContactor1 = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel1() As String
        Get
            Return strTel1
        End Get
        Set(ByVal _value As String)
            If strTel1 <> _value Then
                strTel1 = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax1() As String
        Get
            Return strFax1
        End Get
        Set(ByVal _value As String)
            If strFax1 <> _value Then
                strFax1 = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail1() As String
        Get
            Return strMail1
        End Get
        Set(ByVal _value As String)
            If strMail1 <> _value Then
                strMail1 = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SupplyNo() As String
        Get
            Return strSupplyNo
        End Get
        Set(ByVal _value As String)
            If strSupplyNo <> _value Then
                strSupplyNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactorNo1() As String
        Get
            Return strContactorNo1
        End Get
        Set(ByVal _value As String)
            If strContactorNo1 <> _value Then
                strContactorNo1 = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DelivAddress() As String
        Get
            Return strDelivAddress
        End Get
        Set(ByVal _value As String)
            If strDelivAddress <> _value Then
                strDelivAddress = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DelivAgentNo() As String
        Get
            Return strDelivAgentNo
        End Get
        Set(ByVal _value As String)
            If strDelivAgentNo <> _value Then
                strDelivAgentNo = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OMSLSIDs() As Int32
        Get
            Return lOMSLSIDs
        End Get
        Set(ByVal _value As Int32)
            If lOMSLSIDs <> _value Then
                lOMSLSIDs = _value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "功能接口"

    ''' <summary>
    ''' The default of -1 means reuse the current key. On success the key is recorded and the status
    ''' becomes osLoaded, not osSaved, so a SaveToDB right after a load issues an UPDATE even when
    ''' nothing was edited.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        ' Key 0 is not negative, so it goes to the query like any other key.
        If lKey < 0 Then lKey = lOMSOrderID

        ' Still negative means a new or cleared object; False is returned without touching the
        ' database or the fields.
        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) = True Then
            lOMSOrderID = lKey
            lObjStatus = SysConst.SysObjStatusConstants.osLoaded
            Return True
        Else
            ' LoadDataFromDB may have filled some fields before failing, so everything is reset to
            ' status osEmpty and key -1. The data held before the call is lost even when the key
            ' simply had no row.
            Call ClearData(False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads a row into this object and then detaches it from that row. For example, CopyFromDB(12)
    ''' followed by SaveToDB() leaves row 12 alone and adds a new row with the same values, whose
    ''' key comes from DB_GetInsertID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lOMSOrderID

        If lKey < 0 Then Return False

        ' Shortcut for copying the row this object has just saved. Its fields already match that
        ' row, so nothing is read; as on the full copy path, the key drops to -1 and the status
        ' flips to osEmpty, and the next SaveToDB inserts a duplicate.
        If lKey = lOMSOrderID And lObjStatus = SysConst.SysObjStatusConstants.osSaved Then
            lOMSOrderID = -1
            lObjStatus = SysConst.SysObjStatusConstants.osEmpty
            Return True
        End If

        ' On failure, LoadFromDB has already cleared this object, so a failed copy leaves it empty
        ' with key -1.
        If LoadFromDB(lKey) = True Then
            lOMSOrderID = -1
            lObjStatus = SysConst.SysObjStatusConstants.osEmpty
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Chooses the statement by status: osEmpty inserts, osLoaded updates, and osSaved returns True
    ''' without any SQL. On success the status becomes osSaved, which the property setters undo on
    ''' the next real change.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.osEmpty
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored before it is checked. After a failed insert the
                    ' key therefore holds that value while the status stays osEmpty, so a retry
                    ' inserts again.
                    lOMSOrderID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOMSOrderID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.osSaved
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysConst.SysObjStatusConstants.osLoaded
                    strSQL = GetUpdateSQL()

                    ' The WHERE clause uses the current lOMSOrderID. Success is whatever Boolean
                    ' DB_ExecUpdateSQL returns; this method does not check how many rows matched.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.osSaved
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' Nothing has changed since the last save, so no SQL runs.
                Case SysConst.SysObjStatusConstants.osSaved
                    Return True
                ' Reached for osDeleted or any other status; no SQL runs.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Deletes the row for the given key, or for the current key, and then clears this object
    ''' whichever key was passed. For example, Delete(5) on an object holding row 7 removes row 5
    ''' and also empties this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String = String.Empty

        If lKey < 0 Then lKey = lOMSOrderID

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If


        ' The row is read first so a missing or unreadable key is rejected before any DELETE runs.
        ' The read goes into a copy of this object, so its own fields, key and status are not
        ' changed by it.
        Dim objCheck As OMSCusOrder = CType(Me.MemberwiseClone(), OMSCusOrder)
        If objCheck.LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' lKey is an Int32, so only a number can reach the WHERE clause.
        strSQL = "Delete From OMSCusOrder Where OMSOrderID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData also sets osEmpty and key -1, so after a delete the object behaves
                ' like a new one and its next SaveToDB inserts.
                lObjStatus = SysConst.SysObjStatusConstants.osEmpty
                Call ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills the fields from the first row returned for the key, but sets neither lOMSOrderID nor
    ''' the status; the callers do that. Fields are assigned one at a time, so a column missing from
    ''' the result makes DataRow.Item throw partway through and leaves the earlier fields
    ''' overwritten. The error goes to Sys_WriteDebug and False is returned.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim objTable As DataTable

        Try
            objTable = G_objService.DB_ExecSelectSQLTable("Select * From OMSCusOrder Where OMSOrderID= " & lKey, False)

            ' No table and no rows both mean the key was not found; no field has been changed at
            ' this point.
            If objTable Is Nothing Then Return False
            If objTable.Rows.Count = 0 Then Return False

            ' Each value passes through a service helper before it is stored: SB_MyVal for
            ' numbers, SB_MyTrim for text and DB_MyDate for dates.
            lOMSLSOrderID = G_objService.SB_MyVal(objTable.Rows(0).Item("OMSLSOrderID"))
            strPOSONO = G_objService.SB_MyTrim(objTable.Rows(0).Item("POSONO"))
            dtMakingDate = G_objService.DB_MyDate(objTable.Rows(0).Item("MakingDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("MakingPersonNo"))
            strCustomerNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("CustomerNo"))
            dtLatestDate = G_objService.DB_MyDate(objTable.Rows(0).Item("LatestDate"))
            strLatestPersonNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("LatestPersonNo"))
            strContactor = G_objService.SB_MyTrim(objTable.Rows(0).Item("Contactor"))
            strTel = G_objService.SB_MyTrim(objTable.Rows(0).Item("Tel"))
            strFAX = G_objService.SB_MyTrim(objTable.Rows(0).Item("FAX"))
            strMail = G_objService.SB_MyTrim(objTable.Rows(0).Item("Mail"))
            strLodportNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("LodportNo"))
            strDevportNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("DevportNo"))
            lCargoType = G_objService.SB_MyVal(objTable.Rows(0).Item("CargoType"))
            strContractCode = G_objService.SB_MyTrim(objTable.Rows(0).Item("ContractCode"))
            strSalesNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("SalesNo"))
            strDepNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("DepNo"))
            strRemarks = G_objService.SB_MyTrim(objTable.Rows(0).Item("Remarks"))
            lTotalCount = G_objService.SB_MyVal(objTable.Rows(0).Item("TotalCount"))
            cTotalWeight = G_objService.SB_MyVal(objTable.Rows(0).Item("TotalWeight"))
            dtPayDate = G_objService.DB_MyDate(objTable.Rows(0).Item("PayDate"))
            dtExpDevDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ExpDevDate"))
            dtActDevDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ActDevDate"))
            lPaymentType = G_objService.SB_MyVal(objTable.Rows(0).Item("PaymentType"))
            lServiceType = G_objService.SB_MyVal(objTable.Rows(0).Item("ServiceType"))
            lGoodsType = G_objService.SB_MyVal(objTable.Rows(0).Item("GoodsType"))
            strShpAddress = G_objService.SB_MyTrim(objTable.Rows(0).Item("ShpAddress"))
            lTolPakQty = G_objService.SB_MyVal(objTable.Rows(0).Item("TolPakQty"))
            cTolWeight = G_objService.SB_MyVal(objTable.Rows(0).Item("TolWeight"))
            lTolGoodsQty = G_objService.SB_MyVal(objTable.Rows(0).Item("TolGoodsQty"))
            cTolAmount = G_objService.SB_MyVal(objTable.Rows(0).Item("TolAmount"))
            lSupplyType = G_objService.SB_MyVal(objTable.Rows(0).Item("SupplyType"))
            strTradeCountryNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("TradeCountryNo"))
            strContactorNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("ContactorNo"))
            strCustomNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("CustomNo"))
            strContactor1 = G_objService.SB_MyTrim(objTable.Rows(0).Item("Contactor1"))
            strTel1 = G_objService.SB_MyTrim(objTable.Rows(0).Item("Tel1"))
            strFax1 = G_objService.SB_MyTrim(objTable.Rows(0).Item("Fax1"))
            strMail1 = G_objService.SB_MyTrim(objTable.Rows(0).Item("Mail1"))
            strSupplyNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("SupplyNo"))
            strContactorNo1 = G_objService.SB_MyTrim(objTable.Rows(0).Item("ContactorNo1"))
            strDelivAddress = G_objService.SB_MyTrim(objTable.Rows(0).Item("DelivAddress"))
            strDelivAgentNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("DelivAgentNo"))
            lOMSLSIDs = G_objService.SB_MyVal(objTable.Rows(0).Item("OMSLSIDs"))

            Return True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("OMSCusOrder.LoadDataFromDB", ex.Message)
            Return False
        End Try

    End Function

    '更新语句，可在这里添加相关的修改源文档中数据的语句
    '以便更新时，多张表的数据能够同时更新
    Public Function GetUpdateSQL() As String
        ' Builds one UPDATE that writes every column from the fields, whether changed or not. Text
        ' goes through SB_FormatSQLString inside single quotes, dates are formatted in quotes as
        ' yyyy-MM-dd HH:mm:ss on a 24-hour clock, and numbers are concatenated bare.
        Dim strSQL As String

        strSQL = "Update OMSCusOrder Set "
        strSQL &= "OMSLSOrderID =" & lOMSLSOrderID & ","
        strSQL &= "POSONO ='" & G_objService.SB_FormatSQLString(strPOSONO) & "',"
        ' Example: the ClearData default of 1900-01-01 becomes MakingDate ='1900-01-01 00:00:00'.
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL &= "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "Contactor ='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL &= "Tel ='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL &= "FAX ='" & G_objService.SB_FormatSQLString(strFAX) & "',"
        strSQL &= "Mail ='" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL &= "LodportNo ='" & G_objService.SB_FormatSQLString(strLodportNo) & "',"
        strSQL &= "DevportNo ='" & G_objService.SB_FormatSQLString(strDevportNo) & "',"
        strSQL &= "CargoType =" & lCargoType & ","
        strSQL &= "ContractCode ='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL &= "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL &= "DepNo ='" & G_objService.SB_FormatSQLString(strDepNo) & "',"
        strSQL &= "Remarks ='" & G_objService.SB_FormatSQLString(strRemarks) & "',"
        strSQL &= "TotalCount =" & lTotalCount & ","
        strSQL &= "TotalWeight =" & cTotalWeight & ","
        strSQL &= "PayDate ='" & Format(dtPayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ExpDevDate ='" & Format(dtExpDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ActDevDate ='" & Format(dtActDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "PaymentType =" & lPaymentType & ","
        strSQL &= "ServiceType =" & lServiceType & ","
        strSQL &= "GoodsType =" & lGoodsType & ","
        strSQL &= "ShpAddress ='" & G_objService.SB_FormatSQLString(strShpAddress) & "',"
        strSQL &= "TolPakQty =" & lTolPakQty & ","
        strSQL &= "TolWeight =" & cTolWeight & ","
        strSQL &= "TolGoodsQty =" & lTolGoodsQty & ","
        strSQL &= "TolAmount =" & cTolAmount & ","
        strSQL &= "SupplyType =" & lSupplyType & ","
        strSQL &= "TradeCountryNo ='" & G_objService.SB_FormatSQLString(strTradeCountryNo) & "',"
        strSQL &= "ContactorNo ='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL &= "CustomNo ='" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQL &= "Contactor1 ='" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSQL &= "Tel1 ='" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL &= "Fax1 ='" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL &= "Mail1 ='" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSQL &= "SupplyNo ='" & G_objService.SB_FormatSQLString(strSupplyNo) & "',"
        strSQL &= "ContactorNo1 ='" & G_objService.SB_FormatSQLString(strContactorNo1) & "',"
        strSQL &= "DelivAddress ='" & G_objService.SB_FormatSQLString(strDelivAddress) & "',"
        strSQL &= "DelivAgentNo ='" & G_objService.SB_FormatSQLString(strDelivAgentNo) & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows; a column
        ' added after it needs a comma here.
        strSQL &= "OMSLSIDs ='" & G_objService.SB_FormatSQLString(lOMSLSIDs) & "'"

        ' The key comes from lOMSOrderID, so the statement only matches a row after a load or
        ' insert; with the cleared key it ends in Where OMSOrderID =-1.
        strSQL &= " Where OMSOrderID =" & lOMSOrderID

        Return strSQL
    End Function

    '插入语句，可在这里添加相关的修改源文档中数据的语句
    '以便插入时，多张表的数据能够同时插入
    Public Function GetInsertSQL() As String
        ' Lists every column except OMSOrderID, because SaveToDB takes the new key from the return
        ' value of DB_GetInsertID. Values follow the same quoting rules as in GetUpdateSQL.
        ' Columns and values are matched by position, so both lists must keep the same order.
        Dim strSQL As String

        strSQL = "Insert Into OMSCusOrder ("
        strSQL &= "OMSLSOrderID,"
        strSQL &= "POSONO,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "CustomerNo,"
        strSQL &= "LatestDate,"
        strSQL &= "LatestPersonNo,"
        strSQL &= "Contactor,"
        strSQL &= "Tel,"
        strSQL &= "FAX,"
        strSQL &= "Mail,"
        strSQL &= "LodportNo,"
        strSQL &= "DevportNo,"
        strSQL &= "CargoType,"
        strSQL &= "ContractCode,"
        strSQL &= "SalesNo,"
        strSQL &= "DepNo,"
        strSQL &= "Remarks,"
        strSQL &= "TotalCount,"
        strSQL &= "TotalWeight,"
        strSQL &= "PayDate,"
        strSQL &= "ExpDevDate,"
        strSQL &= "ActDevDate,"
        strSQL &= "PaymentType,"
        strSQL &= "ServiceType,"
        strSQL &= "GoodsType,"
        strSQL &= "ShpAddress,"
        strSQL &= "TolPakQty,"
        strSQL &= "TolWeight,"
        strSQL &= "TolGoodsQty,"
        strSQL &= "TolAmount,"
        strSQL &= "SupplyType,"
        strSQL &= "TradeCountryNo,"
        strSQL &= "ContactorNo,"
        strSQL &= "CustomNo,"
        strSQL &= "Contactor1,"
        strSQL &= "Tel1,"
        strSQL &= "Fax1,"
        strSQL &= "Mail1,"
        strSQL &= "SupplyNo,"
        strSQL &= "ContactorNo1,"
        strSQL &= "DelivAddress,"
        strSQL &= "DelivAgentNo,"
        ' This is the last column, so it has no trailing comma before the closing parenthesis.
        strSQL &= "OMSLSIDs"

        strSQL &= ") Values("
        ' Example: after ClearData the first value written is -1, the default of lOMSLSOrderID.
        strSQL &= lOMSLSOrderID & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPOSONO) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL &= "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFAX) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLodportNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDevportNo) & "',"
        strSQL &= lCargoType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDepNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strRemarks) & "',"
        strSQL &= lTotalCount & ","
        strSQL &= cTotalWeight & ","
        strSQL &= "'" & Format(dtPayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtExpDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtActDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= lPaymentType & ","
        strSQL &= lServiceType & ","
        strSQL &= lGoodsType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strShpAddress) & "',"
        strSQL &= lTolPakQty & ","
        strSQL &= cTolWeight & ","
        strSQL &= lTolGoodsQty & ","
        strSQL &= cTolAmount & ","
        strSQL &= lSupplyType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strTradeCountryNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSupplyNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strContactorNo1) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDelivAddress) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strDelivAgentNo) & "',"
        ' Concatenating with "" turns the number into text; after ClearData this writes -1.
        strSQL &= lOMSLSIDs & ""

        strSQL &= ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to the state of a new one. The status becomes osEmpty; the order key,
    ''' lOMSLSOrderID and lOMSLSIDs become -1; other numbers become 0, text becomes "" and dates
    ''' become 1900-01-01. strErrorMsg is left as it was.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.osEmpty
        lOMSOrderID = -1
        lOMSLSOrderID = -1
        strPOSONO = ""
        ' These default dates are written back as '1900-01-01 00:00:00' by GetUpdateSQL and
        ' GetInsertSQL.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCustomerNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strContactor = ""
        strTel = ""
        strFAX = ""
        strMail = ""
        strLodportNo = ""
        strDevportNo = ""
        lCargoType = 0
        strContractCode = ""
        strSalesNo = ""
        strDepNo = ""
        strRemarks = ""
        lTotalCount = 0
        cTotalWeight = 0
        dtPayDate = CDate("1900-01-01")
        dtExpDevDate = CDate("1900-01-01")
        dtActDevDate = CDate("1900-01-01")
        lPaymentType = 0
        lServiceType = 0
        lGoodsType = 0
        strShpAddress = ""
        lTolPakQty = 0
        cTolWeight = 0
        lTolGoodsQty = 0
        cTolAmount = 0
        lSupplyType = 0
        strTradeCountryNo = ""
        strContactorNo = ""
        strCustomNo = ""
        strContactor1 = ""
        strTel1 = ""
        strFax1 = ""
        strMail1 = ""
        strSupplyNo = ""
        strContactorNo1 = ""
        strDelivAddress = ""
        strDelivAgentNo = ""
        lOMSLSIDs = -1
    End Sub

    ''' <summary>
    ''' This is the constructor's only step, so a new object and a cleared one start from the same
    ''' values.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Each setter calls this when it sees a real change. Only osSaved moves, back to osLoaded, so
    ''' SaveToDB will update again. osEmpty stays osEmpty, so an unsaved object is still inserted,
    ''' and osLoaded already leads to an update.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.osEmpty
                '暂不处理
            Case SysConst.SysObjStatusConstants.osLoaded
                '暂不处理
            Case SysConst.SysObjStatusConstants.osSaved
                lObjStatus = SysConst.SysObjStatusConstants.osLoaded
            ' osDeleted is left as it is, so SaveToDB still rejects it through its Case Else.
            Case SysConst.SysObjStatusConstants.osDeleted
                '暂不处理
        End Select
    End Sub

#End Region



End Class
