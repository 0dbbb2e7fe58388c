' Gathers an order bill or a house bill, plus the order sub-records linked to it, behind one set
' of properties used to fill and edit a bill form. SetService must run first: it stores the shared
' G_objService and hands it to every sub-object. After that, LoadFromDB loads the primary record
' chosen by bill type (0 order bill, 1 house bill) and follows that record's stored IDs to load
' each sub-record. Loading also sets lBillType and bDirect, which steer the pay-mode,
' transport-mode and note properties and the Shipper/Consignee/Notifier text. SaveToDB writes the
' records back and ANDs the results together.
Imports CalvoBex.SysConst
Imports System.Math
''' <summary>
''' Holds no data of its own beyond the bill type, key, direct flag and status; every form property
''' reads or writes one of the sub-objects declared below.
''' </summary>
Public Class SvcCBLadingBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' Goes to SOS_CLEAN only after a successful LoadFromDB; assigning SOS_NEW through ObjStatus
    ''' also runs the reset path.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants 'Ä£¿éµÄ×´Ì¬£¬¼´is dirty
    ''' <summary>
    ''' Never cleared by this class. LoadDataFromDB and LoadFromDB both append with &amp;=, so
    ''' messages from repeated failures pile up in one string.
    ''' </summary>
    Private strErrorMsg As String '´íÎóÏûÏ¢
    ''' <summary>
    ''' 0 means order bill and 1 means house bill. TransModeType, MstPayModeType, SubPayModeType and
    ''' BLNote switch on it. It is 0 until a load sets it.
    ''' </summary>
    Private lBillType As Integer
    ''' <summary>
    ''' Key passed to the most recent LoadDataFromDB call, stored before the load is attempted.
    ''' </summary>
    Private lBillID As Integer
    ''' <summary>
    ''' True until a load decides otherwise. While False, the Shipper, Consignee and Notifier
    ''' getters return looked-up or fixed text instead of the stored values, and their setters
    ''' discard writes.
    ''' </summary>
    Private bDirect As Boolean = True
    ''' <summary>
    ''' The sub-objects are created with the class, so properties can be read before any load
    ''' without hitting Nothing; LoadDataFromDB later fills each one by ID.
    ''' </summary>
    Private objCargoName As New SvcOrderCargoName
    Private objCustom As New SvcOrderCustom
    Private objCustomer As New SvcOrderCustomer
    Private objQuantity As New SvcOrderQuantity
    Private objProfit As New SvcOrderProfit
    Private objShipper As New SvcOrderShipper
    Private objAir As New SvcOrderAir
    Private objSea As New SvcOrderSea
    Private objPort As New SvcOrderPort
    Private objDanger As New SvcOrderDanger
    Private objStock As New SvcOrderStock
    Private objDisVslvoyage As New SvcDisVslvoyage
    ''' <summary>
    ''' House-bill record: the primary record when lBillType is 1, otherwise loaded through the
    ''' order bill's HBillID.
    ''' </summary>
    Private objHBill As New SvcHBill
    ''' <summary>
    ''' Order-bill record: the primary record when lBillType is 0, otherwise loaded through the
    ''' house bill's OrderBillID.
    ''' </summary>
    Private objOrderBill As New SvcOrderBill

#Region "OrderBillÐÅÏ¢£¬ÓÃÓÚ´òÓ¡"
    ''' <summary>
    ''' Writes straight through with no compare-before-assign, unlike most of the setters in this
    ''' region.
    ''' </summary>
    Public Property WholePartType() As Integer
        Get
            Return objOrderBill.WholePartType
        End Get
        Set(ByVal Value As Integer)
            objOrderBill.WholePartType = Value
        End Set
    End Property
    '½ø¿Ú¡¢³ö¿Ú±êÖ¾,0£½Import£¬1£½Export
    Public Property ImExType() As Integer
        Get
            Return objOrderBill.ImExType
        End Get
        Set(ByVal Value As Integer)
            ' Assigns only when the value differs, so the underlying property is not touched when
            ' the caller re-sets the same value; most setters below follow this pattern.
            If objOrderBill.ImExType <> Value Then
                objOrderBill.ImExType = Value
            End If
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            Return objOrderBill.AirSeaType
        End Get
        Set(ByVal Value As Integer)
            If objOrderBill.AirSeaType <> Value Then
                objOrderBill.AirSeaType = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored on the house-bill record, so it is available for both bill types once the related
    ''' house bill has loaded.
    ''' </summary>
    Public Property HBLType() As Integer
        Get
            Return objHBill.HBLType
        End Get
        Set(ByVal Value As Integer)
            If objHBill.HBLType <> Value Then
                objHBill.HBLType = Value
            End If
        End Set
    End Property

    Public Property OrderBillCode() As String
        Get
            Return objOrderBill.OrderBillCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.OrderBillCode <> Value Then
                objOrderBill.OrderBillCode = Value
            End If
        End Set
    End Property
    Public Property DRCode() As String
        Get
            Return objOrderBill.DRCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.DRCode <> Value Then
                objOrderBill.DRCode = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Master bill code is kept on the house-bill record, not on the order bill.
    ''' </summary>
    Public Property MBLCode() As String
        Get
            Return objHBill.MBLCode
        End Get
        Set(ByVal Value As String)
            objHBill.MBLCode = Value
        End Set
    End Property
    Public Property BLCode() As String
        Get
            Return objHBill.BLCode
        End Get
        Set(ByVal Value As String)
            objHBill.BLCode = Value
        End Set
    End Property
    Public Property CustomerCode() As String
        Get
            Return objCustomer.CustomerCode
        End Get
        Set(ByVal Value As String)
            objCustomer.CustomerCode = Value
        End Set
    End Property
    'f2 in order bill form
    Public ReadOnly Property ReferenceCode() As String
        Get
            Return objHBill.ReferenceCode
        End Get
    End Property
    'f3 in order bill form
    '±íÊ¾ÒµÎñÀ´Ô´,´Ó¾­ÓÉ²¿ÃÅÀ´ÊÇ²¿ÃÅ´úÂë
    'ÈçÊÇµ¥¶ÀºóÀ´ÌîÈë
    Public ReadOnly Property MasterCode() As String
        Get
            Return objHBill.MasterCode
        End Get
    End Property
    'f1 in hbill form ¶¥²¿1
    Public Property Shipper() As String
        Get
            ' Receives the text found by MT_ExactSearch in the not-direct branch.
            Dim tmpStr As String = ""
            If bDirect Then
                Return objShipper.Shipper
            Else
                ' For a non-direct bill, searches the shipper maintenance table for the key held
                ' in system parameter NO_SHIPPER, and returns "" on no match. This query runs on
                ' every read.
                If G_objService.MT_ExactSearch(MaintainTypeConstants.MTE_SHIPPER, G_objService.LG_GetParaStr(NO.NO_SHIPPER), "", "", tmpStr) Then
                    Return tmpStr
                Else
                    Return ""
                End If

            End If
        End Get
        Set(ByVal value As String)
            ' Writes are accepted only for direct bills; in the other case the value is dropped,
            ' not stored for later.
            If bDirect Then
                If objShipper.Shipper <> value Then
                    objShipper.Shipper = value
                End If

            End If
        End Set
    End Property
    'f2 in hbill form ¶¥²¿3
    Public Property Consignee() As String
        Get
            If bDirect Then
                Return objShipper.Consignee
            Else
                ' For a non-direct bill, the consignee block is built from the agent record named
                ' by AgentNo; see GetAgentInfo.
                Return GetAgentInfo()
            End If
        End Get
        Set(ByVal value As String)
            If bDirect Then
                If objShipper.Consignee <> value Then
                    objShipper.Consignee = value
                End If
            End If
        End Set
    End Property
    'f3 in hbill form ¶¥²¿5
    Public Property Notifier() As String
        Get
            If bDirect Then
                Return objShipper.Notifier
            Else
                ' Non-direct bills always print this fixed text as the notify party.
                Return "SAME AS CONSIGNEE"
            End If
        End Get
        Set(ByVal value As String)
            If bDirect Then

                If objShipper.Notifier <> value Then
                    objShipper.Notifier = value
                End If
            End If
        End Set
    End Property
    'agent
    Public ReadOnly Property BLAgent() As String
        Get
            Return objShipper.BLAgent
        End Get

    End Property
    'd1 in hbill form
    Public Property PreCarriage() As String
        Get
            Return objPort.PreCarriage
        End Get
        Set(ByVal value As String)
            If objPort.PreCarriage <> value Then
                objPort.PreCarriage = value
            End If
        End Set
    End Property
    'd2 in hbill form
    Public Property CargoSource() As String
        Get
            Return objPort.CargoSource
        End Get
        Set(ByVal value As String)
            If objPort.CargoSource <> value Then
                objPort.CargoSource = value
            End If
        End Set
    End Property
    'd4 in hbill form
    Public Property VessleName() As String
        Get
            Return objOrderBill.VessleName
        End Get
        Set(ByVal value As String)
            objOrderBill.VessleName = value
        End Set
    End Property
    'd8 in hbill form
    Public Property Voyage() As String
        Get
            Return objOrderBill.Voyage
        End Get
        Set(ByVal value As String)
            objOrderBill.Voyage = value
        End Set
    End Property
    'b1 in hbill form
    Public Property LoadingPortNo() As String
        Get
            Return objPort.LoadingPortNo
        End Get
        Set(ByVal value As String)
            If objPort.LoadingPortNo <> value Then
                objPort.LoadingPortNo = value
            End If
        End Set
    End Property
    'b2 in hbill form
    Public Property LoadingPortName() As String
        Get
            Return objPort.LoadingPortName
        End Get
        Set(ByVal value As String)
            If objPort.LoadingPortName <> value Then
                objPort.LoadingPortName = value
            End If
        End Set
    End Property
    'b3 in hbill form
    Public Property DischargePortNo() As String
        Get
            ' Falls back to the delivery port when no discharge port is recorded. Example:
            ' discharge "" and delivery "P1" reads as "P1". The setter writes only the discharge
            ' record, so setting "" brings the fallback back.
            If objDisVslvoyage.DischargePortNo <> "" Then
                Return objDisVslvoyage.DischargePortNo
            Else
                Return objPort.DeliveryPortNo
            End If
        End Get
        Set(ByVal value As String)
            If objDisVslvoyage.DischargePortNo <> value Then
                objDisVslvoyage.DischargePortNo = value
            End If
        End Set
    End Property
    'b4 in hbill form
    Public Property DischargePortName() As String
        Get
            ' Same fallback as DischargePortNo, applied to the port name.
            If objDisVslvoyage.DischargePortName <> "" Then
                Return objDisVslvoyage.DischargePortName
            Else
                Return objPort.DeliveryPortName
            End If
        End Get
        Set(ByVal value As String)
            If objDisVslvoyage.DischargePortName <> value Then
                objDisVslvoyage.DischargePortName = value
            End If
        End Set
    End Property
    'b5 in hbill form
    Public Property DeliveryPortNo() As String
        Get
            Return objPort.DeliveryPortNo
        End Get
        Set(ByVal value As String)
            If objPort.DeliveryPortNo <> value Then
                objPort.DeliveryPortNo = value
            End If
        End Set
    End Property
    'b6 in hbill form
    Public Property DeliveryPortName() As String
        Get
            Return objPort.DeliveryPortName
        End Get
        Set(ByVal value As String)
            If objPort.DeliveryPortName <> value Then
                objPort.DeliveryPortName = value
            End If
        End Set
    End Property
    'b7 in hbill form
    Public Property Destination() As String
        Get
            Return objPort.Destination
        End Get
        Set(ByVal value As String)
            If objPort.Destination <> value Then
                objPort.Destination = value
            End If
        End Set
    End Property
    'c8 in hbill form
    Public ReadOnly Property HBLDestination() As String
        Get
            Return objHBill.HBLDestination
        End Get
    End Property
    'g1 in hbill form
    Public Property QuantityCount() As Integer
        Get
            Return objQuantity.QuantityCount
        End Get
        Set(ByVal value As Integer)
            If objQuantity.QuantityCount <> value Then
                objQuantity.QuantityCount = value
            End If
        End Set
    End Property
    'g2 in hbill form
    Public Property WeightCount() As Decimal
        Get
            Return objQuantity.WeightCount
        End Get
        Set(ByVal value As Decimal)
            If objQuantity.WeightCount <> value Then
                objQuantity.WeightCount = value
            End If
        End Set
    End Property
    'g3 in hbill form
    Public Property VolumnCount() As Decimal
        Get
            Return objQuantity.VolumnCount
        End Get
        Set(ByVal value As Decimal)
            If objQuantity.VolumnCount <> value Then
                objQuantity.VolumnCount = value
            End If
        End Set
    End Property
    'g4 in hbill form
    Public Property Package() As String
        Get
            Return objQuantity.Package
        End Get
        Set(ByVal value As String)
            If objQuantity.Package <> value Then
                objQuantity.Package = value
            End If
        End Set
    End Property
    Public Property FeeWeightCount() As Decimal
        Get
            Return objQuantity.FeeWeightCount
        End Get
        Set(ByVal value As Decimal)
            If objQuantity.FeeWeightCount <> value Then
                objQuantity.FeeWeightCount = value
            End If
        End Set
    End Property
    ' g5 in hbill form
    Public Property CargoName() As String
        Get
            Return objCargoName.CargoName
        End Get
        Set(ByVal value As String)
            objCargoName.CargoName = value
        End Set
    End Property
    'g6 in hbill form
    Public Property Mark() As String
        Get
            Return objCargoName.Mark
        End Get
        Set(ByVal value As String)
            objCargoName.Mark = value
        End Set
    End Property
    Public Property TransModeType() As Integer
        Get
            Dim lReturn As Integer
            ' Reads from the record that matches lBillType. Any other bill type leaves lReturn at
            ' the Integer default of 0, and the setter ignores the write.
            Select Case lBillType
                Case 0 'orderbill
                    lReturn = objOrderBill.TransModeType
                Case 1 'HBill
                    lReturn = objHBill.HTransModeType
            End Select
            Return lReturn
        End Get
        Set(ByVal Value As Integer)
            Select Case lBillType
                Case 0 'orderbill
                    If objOrderBill.TransModeType <> Value Then
                        objOrderBill.TransModeType = Value
                    End If
                Case 1 'HBill
                    If objHBill.HTransModeType <> Value Then
                        objHBill.HTransModeType = Value
                    End If
            End Select
        End Set
    End Property
    Public Property MstPayModeType() As Integer
        Get
            Dim lReturn As Integer
            ' Drives PrepaidAt and PayableAt below, so which record supplies the pay mode depends
            ' on lBillType.
            Select Case lBillType
                Case 0 'orderbill
                    lReturn = objOrderBill.MstPayModeType
                Case 1 'HBill
                    lReturn = objHBill.HMstPayModeType
            End Select
            Return lReturn
        End Get
        Set(ByVal Value As Integer)
            Select Case lBillType
                Case 0 'orderbill
                    If objOrderBill.MstPayModeType <> Value Then
                        objOrderBill.MstPayModeType = Value
                    End If
                Case 1 'HBill
                    If objHBill.HMstPayModeType <> Value Then
                        objHBill.HMstPayModeType = Value
                    End If
            End Select
        End Set
    End Property
    'j1 in hbill form
    Public ReadOnly Property SayTotal() As String
        Get
            ' A system value of SCJ that reads as 0 prints the free-text package. Any other value
            ' prints the package-unit field looked up by PackageNo. Example: 12 cartons with
            ' package "CARTONS" gives "TOTAL: <12 in English words> (12) CARTONS ONLY".
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(Systm.SCJ)) = 0 Then
                Return "TOTAL: " & G_objService.SB_ConvertNumToEnglish(objQuantity.QuantityCount) & " (" & CStr(objQuantity.QuantityCount) & ") " & objQuantity.Package & " ONLY"
            Else
                Return "TOTAL: " & G_objService.SB_ConvertNumToEnglish(objQuantity.QuantityCount) & " (" & CStr(objQuantity.QuantityCount) & ") " & G_objService.MT_GetFieldContent(MaintainTypeConstants.MTE_Package_UNITCV, objQuantity.PackageNo) & " ONLY"
            End If

        End Get
    End Property
    Public ReadOnly Property BarCode() As String
        Get
            Return objHBill.HBarCode
        End Get
    End Property
    'f9 in hbill form
    Public ReadOnly Property ExchangeRate() As Decimal
        Get
            ' The USD exchange rate comes from the profit sub-record. For house bills, that record
            ' was loaded through the order bill's profit ID.
            Return objProfit.USDExchangeRate
        End Get
    End Property
    'f10 in hbill form
    Public ReadOnly Property PrepaidAt() As String
        Get

            ' PrepaidAt and PayableAt divide the same PayAtPlace value by pay mode. Prepaid or
            ' check-by-bill shows it here, collect or assign-at-place shows it in PayableAt, and
            ' any other mode leaves both empty.
            Select Case MstPayModeType
                Case PayModeConstants.PMC_Prepaid, PayModeConstants.PMC_CheckByBill
                    Return objHBill.PayAtPlace
                Case PayModeConstants.PMC_COLLECT, PayModeConstants.PMC_AssignAtPlace
                    Return ""
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    Public ReadOnly Property PayableAt() As String
        Get
            Select Case MstPayModeType
                Case PayModeConstants.PMC_Prepaid, PayModeConstants.PMC_CheckByBill
                    Return ""
                Case PayModeConstants.PMC_COLLECT, PayModeConstants.PMC_AssignAtPlace
                    Return objHBill.PayAtPlace
                Case Else
                    Return ""
            End Select
        End Get
    End Property
    'f11 in hbill form
    Public ReadOnly Property IssuePlaceName() As String
        Get
            Return objHBill.IssuePlaceName
        End Get
    End Property
    'f12 in hbill form
    Public ReadOnly Property IssueDate() As Date
        Get
            Return objHBill.IssueDate
        End Get
    End Property
    '²»ÊÇÕæÕýµÄÊý
    Public ReadOnly Property HBLOriCount() As String
        Get
            ' Combines the English wording of the original count with its digits in parentheses,
            ' using the same converter as SayTotal.
            Return G_objService.SB_ConvertNumToEnglish(objHBill.HBLOriCount) & " (" & CStr(objHBill.HBLOriCount) & ")"
        End Get
    End Property

    Public ReadOnly Property OnBrdVslvoy() As String
        Get
            Return objHBill.OnBrdVslvoy
        End Get
    End Property
    Public ReadOnly Property OnBrdLoading() As String
        Get
            Return objHBill.OnBrdLoading
        End Get
    End Property
    Public Property BLNote() As String
        Get
            ' Bill types other than 0 and 1 fall out of the Select and read as "".
            Select Case lBillType
                Case 0 'orderbill
                    Return objOrderBill.MBLNote
                Case 1 'HBill
                    Return objHBill.HBLNote
            End Select
            Return ""
        End Get
        Set(ByVal Value As String)
            ' An order bill writes MBLNote, matching the getter; other bill types write the
            ' house-bill note.
            If lBillType = 0 Then
                If objOrderBill.MBLNote <> Value Then
                    objOrderBill.MBLNote = Value
                End If
            ElseIf objHBill.HBLNote <> Value Then
                objHBill.HBLNote = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ContainerInfo() As String
        Get
            Return objSea.SeaConNote
        End Get
    End Property
    ''' <summary>
    ''' Returns the live sub-object, not a copy, so edits made through it are written by the next
    ''' SaveToDB; the same holds for Obj_Sea and Obj_Air.
    ''' </summary>
    Public ReadOnly Property Obj_Danger() As SvcOrderDanger
        Get
            Return objDanger
        End Get
    End Property

    Public ReadOnly Property Obj_Sea() As SvcOrderSea
        Get
            Return objSea
        End Get
    End Property
    Public ReadOnly Property Obj_Air() As SvcOrderAir
        Get
            Return objAir
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Runs the same reset routine that ObjStatus uses when status is set to SOS_NEW.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Takes effect only when the passed service reports a database connection. It then becomes the
    ''' shared G_objService and is pushed to every sub-object. With no connection, nothing changes
    ''' and the call returns False.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetServiceOther()
            Return True
        Else
            Return False
        End If

    End Function
    '-------------------------------------------------
    ' ÊôÐÔ£ºObjectStatus	(RW)
    ' ¹¦ÄÜ£ºÉèÖÃÄ£¿éµÄ×´Ì¬£¬¼´is dirty
    '-------------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Acts only on a real change. Moving to SOS_NEW from any other status triggers the
            ' reset; setting SOS_NEW again while already new does nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
                If lObjStatus = SysObjStatusConstants.SOS_NEW Then
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property
    '-------------------------------------------------
    ' ÊôÐÔ£ºErrorMessage	(RO)
    ' ¹¦ÄÜ£º·µ»Ø´íÎóÐÅÏ¢
    '-------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' A negative key leaves the function at once with the default False: no error message is set
    ''' and no data is cleared. Otherwise it checks the connection, delegates to LoadDataFromDB, and
    ''' marks the object clean on success.
    ''' </summary>
    Public Function LoadFromDB(ByVal lBillType As Integer, ByVal lBillBillKey As Integer, ByVal bTmpDirect As Boolean) As Boolean
        ' Runtime errors anywhere below also jump to L1, so they get the same clear-and-report
        ' handling as an explicit failure.
        On Error GoTo L1
        If lBillBillKey < 0 Then
            Exit Function
        End If
        Dim bTmp As Boolean = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lBillType, lBillBillKey, bTmpDirect) Then
                bTmp = True
            Else
                GoTo L1
            End If
        Else
            ' Records a no-connection message before the shared failure path appends any runtime
            ' error text.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only when the load succeeded; the failure paths return False without changing
        ' the status.
        lObjStatus = SysObjStatusConstants.SOS_CLEAN
        Return bTmp
' Shared failure exit, reached both by GoTo L1 and by On Error. It clears data and appends the
' current error text to the message.
L1:
        Call ClearData()
        strErrorMsg &= ErrorToString()

        Return False
    End Function

    'Œ Œ××éÏìÓ¦µÄÊ±¼ä
    Public Function SaveToDB() As Boolean

        ' The house-bill and order-bill records are saved only when their own status is not
        ' SOS_NEW. Every sub-object below is saved unconditionally with arguments (0, -1).
        Dim bTmp As Boolean = True
        If objHBill.ObjStatus <> SysObjStatusConstants.SOS_NEW Then
            If Not objHBill.SaveToDB(-1) Then
                bTmp = False
            End If
        End If


        If objOrderBill.ObjStatus <> SysObjStatusConstants.SOS_NEW Then
            ' VB's And does not short-circuit, and the save call comes first anyway, so every save
            ' runs even after an earlier one has failed.
            bTmp = objOrderBill.SaveToDB(-1) And bTmp

        End If

        bTmp = objCargoName.SaveToDB(0, -1) And bTmp
        bTmp = objCustom.SaveToDB(0, -1) And bTmp
        bTmp = objCustomer.SaveToDB(0, -1) And bTmp
        ' The quantity record's save takes a third argument, passed as 0 here.
        bTmp = objQuantity.SaveToDB(0, -1, 0) And bTmp
        bTmp = objProfit.SaveToDB(0, -1) And bTmp
        bTmp = objShipper.SaveToDB(0, -1) And bTmp
        bTmp = objAir.SaveToDB(0, -1) And bTmp
        bTmp = objSea.SaveToDB(0, -1) And bTmp
        bTmp = objPort.SaveToDB(0, -1) And bTmp
        bTmp = objDanger.SaveToDB(0, -1) And bTmp
        bTmp = objStock.SaveToDB(0, -1) And bTmp
        bTmp = objDisVslvoyage.SaveToDB(0, -1) And bTmp
        ' Returns True only when every individual save succeeds.
        Return bTmp
    End Function

#Region "ÄÚ²¿º¯Êý"
    '-------------------------------------------------
    ' ¹¦ÄÜ£º´ÓÊý¾Ý¿â¶ÁÈ¡Êý¾Ý
    ' ÏÂÈë£ºUser
    ' ·µ»Ø£º³É¹¦£¬truue£»Ê§°Ü£¬False
    '-------------------------------------------------
    Private Function LoadDataFromDB(ByVal BillType As Integer, ByVal BillKey As Integer, ByVal bTmpDirect As Boolean) As Boolean

        ' Bill key and type are stored before anything is loaded, so the type-switched properties
        ' follow the new type even if the load fails.
        On Error GoTo L0
        lBillID = BillKey
        lBillType = BillType
        If BillType = 0 Then
            bDirect = bTmpDirect
        Else
            bDirect = True
        End If
        Dim bReturn As Boolean = False
        Select Case lBillType
            Case 0 'orderbill
                ' Only the primary record's load result decides success. The sub-object LoadFromDB
                ' results are not checked.
                If objOrderBill.LoadFromDB(lBillID) = True Then
                    objCargoName.LoadFromDB(objOrderBill.OrderCargoNameID)

                    objCustom.LoadFromDB(objOrderBill.OrderCustomID)
                    objCustomer.LoadFromDB(objOrderBill.OrderCustomerID)
                    objQuantity.LoadFromDB(objOrderBill.OrderQuantityID)
                    objProfit.LoadFromDB(objOrderBill.OrderProfitID)
                    objShipper.LoadFromDB(objOrderBill.OrderShipperID)
                    objPort.LoadFromDB(objOrderBill.OrderPortID)
                    objDanger.LoadFromDB(objOrderBill.OrderDangerID)
                    objStock.LoadFromDB(objOrderBill.OrderStockID)
                    objDisVslvoyage.LoadFromDB(objOrderBill.OrderDisVslvoyageID)
                    ' The related house bill is loaded through HBillID, so house-bill-backed
                    ' properties such as BLCode and IssueDate work for order bills too.
                    objHBill.LoadFromDB(objOrderBill.HBillID)
                    objSea.LoadFromDB(objOrderBill.OrderSeaID)
                    objAir.LoadFromDB(objOrderBill.OrderAirID)
                    ' An order bill counts as direct only when its MBL delivery type is
                    ' BDT_DIRECT; every other type switches the party getters to their
                    ' substitutes.
                    If objOrderBill.MBLDeliveryType = BLDeliveryType.BDT_DIRECT Then
                        bDirect = True
                    Else
                        bDirect = False
                    End If
                    'b *** Set Input Values ***
                    bReturn = True
                Else
                    ' Returns the default False without adding an error message.
                    Exit Function
                End If
                'e *** End of Set Input Values ***
            Case 1 'Hbill
                If objHBill.LoadFromDB(lBillID) = True Then
                    objOrderBill.LoadFromDB(objHBill.OrderBillID)
                    objCargoName.LoadFromDB(objHBill.OrderCargoNameID)
                    objCustom.LoadFromDB(objHBill.OrderCustomID)
                    objCustomer.LoadFromDB(objHBill.OrderCustomerID)
                    objQuantity.LoadFromDB(objHBill.OrderQuantityID)
                    objProfit.LoadFromDB(objOrderBill.OrderProfitID)
                    objShipper.LoadFromDB(objHBill.OrderShipperID)
                    objPort.LoadFromDB(objHBill.OrderPortID)
                    objDanger.LoadFromDB(objHBill.OrderDangerID)
                    objStock.LoadFromDB(objHBill.OrderStockID)
                    objDisVslvoyage.LoadFromDB(objHBill.OrderDisVslvoyageID)
                    objAir.LoadFromDB(objHBill.OrderAirID)
                    objSea.LoadFromDB(objOrderBill.OrderSeaID)
                    ' House bills are always treated as direct, so their party fields come
                    ' straight from the shipper record.
                    bDirect = True
                    'b *** Set Input Values ***
                    bReturn = True
                Else
                    Exit Function
                End If
            Case Else
                ' Bill types other than 0 and 1 fail silently, with no error message.
                Exit Function
        End Select
        Return bReturn
L0:
        ' Appends the runtime error text. The caller then appends again at its own L1, because it
        ' treats this False as a failure.
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    '-------------------------------------------------
    ' ÏÂÃæÊÇÒ»Ð©ÖØÔØº¯Êý
    '-------------------------------------------------

    '-------------------------------------------------
    ' ¹¦ÄÜ£º·µ»Ø¸üÐÂÓéÊý¾Ý¿âµÄSQL
    ' ÏÂÈë£ºÎÞ
    ' ·µ»Ø£ºstring : SQL
    '-------------------------------------------------
    Private Function GetUpdateSQL() As String
        Return ""
    End Function

    '-------------------------------------------------
    ' ¹¦ÄÜ£º·µ»Ø²åÈëÓéÊý¾Ý¿âµÄSQL
    ' ÏÂÈë£ºÎÞ
    ' ·µ»Ø£ºstring : SQL
    '-------------------------------------------------
    Private Function GetInsertSQL() As String
        Return ""
    End Function

    '-------------------------------------------------
    ' ¹¦ÄÜ£ºÇå¿ÕÊý¾Ý£¬ÊµÏÖÊý¾Ý¼°ÊôÐÔµÄ³õÊ¼»¯
    ' ÏÂÈë£ºÎÞ
    ' ·µ»Ø£ºÎÞ
    '-------------------------------------------------
    Private Sub ClearData()

    End Sub

    '-------------------------------------------------
    ' ¹¦ÄÜ£ºÉèÖÃÎªÄ¬ÈÏÖµ
    ' ÏÂÈë£ºÎÞ
    ' ·µ»Ø£ºÎÞ
    '-------------------------------------------------
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '-------------------------------------------------
    ' ¹¦ÄÜ£º¸Ä±äÄ£¿é×´Ì¬ £¬Ö»ÄÜÕâÑù¸Ä£¬
    ' ÏÂÈë£ºÎÞ
    ' ·µ»Ø£ºÎÞ
    '-------------------------------------------------
    Private Sub ChangeObjStatus()
        ' The only transition made here is SOS_CLEAN to SOS_DIRTY; new, dirty and deleted objects
        ' keep their status.
        Select Case lObjStatus
            Case SysObjStatusConstants.SOS_NEW
            Case SysObjStatusConstants.SOS_DIRTY
            Case SysObjStatusConstants.SOS_CLEAN
                lObjStatus = SysObjStatusConstants.SOS_DIRTY
            Case SysObjStatusConstants.SOS_DELETED
        End Select
    End Sub

    ''' <summary>
    ''' Called only from SetService after the connection check passes, so every sub-object receives
    ''' a connected service.
    ''' </summary>
    Private Sub SetServiceOther()
        objOrderBill.SetService(G_objService)
        objCargoName.SetService(G_objService)
        objCustom.SetService(G_objService)
        objCustomer.SetService(G_objService)
        objQuantity.SetService(G_objService)
        objProfit.SetService(G_objService)
        objShipper.SetService(G_objService)
        objAir.SetService(G_objService)
        objSea.SetService(G_objService)
        objPort.SetService(G_objService)
        objDanger.SetService(G_objService)
        objStock.SetService(G_objService)
        objDisVslvoyage.SetService(G_objService)
        objHBill.SetService(G_objService)
    End Sub
    ''' <summary>
    ''' Creates and loads a fresh maintenance object on every call, so each Consignee read for a
    ''' non-direct bill queries again.
    ''' </summary>
    Private Function GetAgentInfo() As String
        Dim objMT As New MTObject
        Dim strReturn As String = ""
        objMT.SetService(G_objService)
        ' The agent key comes from the order bill's AgentNo. If that record fails to load, the
        ' result is "".
        If objMT.LoadFromDB(objOrderBill.AgentNo) Then
            ' Builds five lines (English name, address, CTC contact, TEL, FAX) joined by CR/LF,
            ' with no line break after the fax.
            strReturn = objMT.ObjectNameE & vbCrLf
            strReturn &= objMT.Address & vbCrLf
            strReturn &= "CTC: " & objMT.LinkMan1 & vbCrLf
            strReturn &= "TEL: " & objMT.Tel1 & vbCrLf
            strReturn &= "FAX: " & objMT.Fax1

        End If
        Return strReturn
    End Function
#End Region


#Region "ÐÞ¸Ä"
    '--------------------------------------------
    'order bill
    Public Property AirCarrierCode() As String
        Get
            Return objOrderBill.AirCarrierCode
        End Get
        Set(ByVal Value As String)
            If objOrderBill.AirCarrierCode <> Value Then
                objOrderBill.AirCarrierCode = Value
            End If
        End Set
    End Property
    'customer
    Public Property CustomerNo() As String
        Get
            Return objCustomer.CustomerNo
        End Get
        Set(ByVal Value As String)

            objCustomer.CustomerNo = Value
        End Set
    End Property
    Public ReadOnly Property Contactor() As String
        Get
            ' Looks up the contactor field using the customer's fixed consignee number, not
            ' CustomerNo.
            Return G_objService.MT_GetFieldContent(MaintainTypeConstants.MTE_CONTACTOR, objCustomer.FixConsigneeNo)
        End Get
    End Property

    Public Property SubPayModeType() As Integer
        Get
            Dim lReturn As Integer
            ' Same dispatch rule as TransModeType: the order bill for type 0, the house bill for
            ' type 1, otherwise 0 and writes ignored.
            Select Case lBillType
                Case 0 'orderbill
                    lReturn = objOrderBill.SubPayModeType
                Case 1 'HBill
                    lReturn = objHBill.HSubPayModeType
            End Select
            Return lReturn
        End Get
        Set(ByVal Value As Integer)
            Select Case lBillType
                Case 0 'orderbill
                    If objOrderBill.SubPayModeType <> Value Then
                        objOrderBill.SubPayModeType = Value
                    End If
                Case 1 'HBill
                    If objHBill.HSubPayModeType <> Value Then
                        objHBill.HSubPayModeType = Value
                    End If
            End Select
        End Set
    End Property
    ''' <summary>
    ''' For non-direct bills, changing this changes the next Consignee read, because GetAgentInfo
    ''' reads AgentNo each time.
    ''' </summary>
    Public Property AgentNo() As String
        Get
            Return objOrderBill.AgentNo
        End Get
        Set(ByVal Value As String)

            If objOrderBill.AgentNo <> Value Then
                objOrderBill.AgentNo = Value
            End If
        End Set
    End Property
    Public Property OPNo() As String
        Get
            Return objOrderBill.OPNo
        End Get
        Set(ByVal Value As String)

            objOrderBill.OPNo = Value
        End Set
    End Property
    Public Property ShippingDate() As Date
        Get
            Return objOrderBill.ShippingDate
        End Get
        Set(ByVal Value As Date)
            If objOrderBill.ShippingDate <> Value Then
                objOrderBill.ShippingDate = Value
            End If
        End Set
    End Property
    Public Property ArriveDate() As Date
        Get
            Return objOrderBill.ArriveDate
        End Get
        Set(ByVal Value As Date)

            objOrderBill.ArriveDate = Value
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return objOrderBill.DepartmentNo
        End Get
        Set(ByVal Value As String)

            objOrderBill.DepartmentNo = Value
        End Set
    End Property
    Public Property CargoNameC() As String
        Get
            ' The Chinese cargo name lives on the quantity record, not on the cargo-name record
            ' used by CargoName and Mark.
            Return objQuantity.CargoNameC
        End Get
        Set(ByVal Value As String)

            objQuantity.CargoNameC = Value
        End Set
    End Property
    Public ReadOnly Property FaxCode() As String
        Get
            ' Read-only view of the customer record's fax.
            Return objCustomer.Fax
        End Get
    End Property

    Public Property CarrierNo() As String
        Get
            Return objOrderBill.CarrierNo
        End Get
        Set(ByVal Value As String)

            If objOrderBill.CarrierNo <> Value Then
                objOrderBill.CarrierNo = Value
            End If
        End Set
    End Property
    Public Property OrderAgentNo() As String
        Get
            Return objOrderBill.OrderAgentNo
        End Get
        Set(ByVal Value As String)

            If objOrderBill.OrderAgentNo <> Value Then
                objOrderBill.OrderAgentNo = Value
            End If
        End Set
    End Property
    Public ReadOnly Property StockCompanyNo() As String
        Get
            ' Taken from the stock sub-record, loaded by the stock ID of whichever bill is
            ' primary.
            Return objStock.StockCompanyNo
        End Get
    End Property
    ' BL NO:PAGE 1 RIGHT CORNOR TOP
    ' BL NO:PAGE 3 RIGHT CORNOR THIRD
    Public ReadOnly Property HBLDistributeNo() As String
        Get
            ' Per the note above, this number is printed at two places on the form.
            Return objHBill.HBLDistributeNo
        End Get
    End Property
#End Region


End Class
