' Holds one outbound warehouse record from the WMSOutMain table as an object: fields mirror the
' table's columns, LoadFromDB fills them from one row, and the property setters track edits
' through lObjStatus. A connected service must be handed in through SetService before any database
' method runs, because every query, generated number and log entry goes through G_objService.
' Delete checks for fee rows and deletes the WMSOutItem children through their own Delete. It then
' unlinks the pre-outbound, fee and sale rows, removes the header, logs it and clears the object.
' Other routines recompute header totals from the items, copy a record into a new inbound
' pre-receipt, and price day counts against banded fee rules.
Option Strict Off
Option Explicit On


Imports CalvoBex.SysConst
Imports CalvoBex.SysServer
Imports CalvoBex.SysPub
Imports ADODB
Public Class WMSOutMain : Inherits SysBaseCargo
    ''' <summary>
    ''' Edit state of the object. It starts as Obj_NoSave and becomes Obj_LoadFromDB after a
    ''' successful LoadFromDB. ChangeObjStatus moves only that state on to Obj_Modified, and
    ''' ClearData or a successful Delete puts it back to Obj_NoSave.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.Obj_NoSave 
    ''' <summary>
    ''' Error text for callers. Several failure paths append to it rather than replace it:
    ''' LoadFromDB's exit, LoadDataFromDB's handler and Delete's exit. Text from an earlier failure
    ''' on the same instance can therefore sit in front of a newer message.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' The constructor resets every field through SetDefaultNew. A fresh object therefore has key
    ''' -1, bill links of -1 and the placeholder dates before any load.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when its database connection is open. On a closed connection it
    ''' returns False and leaves the current service as it was. Every query in this class runs
    ''' through the stored service, so callers should check this result before loading or deleting.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A different value overwrites the edit state directly. This skips the Obj_LoadFromDB to
    ''' Obj_Modified rule that ChangeObjStatus applies.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Read this after LoadFromDB or Delete returns False to get the reason. Nothing in this class
    ''' resets it after a later success.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    
    
''' <summary>
''' Backing fields, one per WMSOutMain column of the same name without the type prefix.
''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData all follow this list. A new column has
''' to be added to each of them and given a property.
''' </summary>
Private lOutMainID As Int32
Private lOutMainType As Int32
Private strOutMainCode As String
Private dtOutMainDate As Date
Private strOutMainTime As String
Private cOutMainQuantity As Decimal
Private lOutMainStatus As Int32
Private strOutMainNote As String
Private strOutPersonNo As String
''' <summary>
''' strDeparmentNo and strDepartmentNo are separate fields bound to the separate columns DeparmentNo
''' and DepartmentNo. Both are loaded and written back, but the delete log reports only
''' strDepartmentNo.
''' </summary>
Private strDeparmentNo As String
Private lCommitFlag As Int32
Private dtCommitDate As Date
Private strCommitPersonNo As String
Private lConfirmFlag As Int32
Private dtConfirmDate As Date
Private strConfirmPersonNo As String
Private strBuyerNo As String
Private strOutCustomerNo As String
Private strWareHouseNo As String
Private dtMakingDate As Date
Private strMakingPersonNo As String
Private strDepartmentNo As String
Private strOutMainFlowNo As String
Private cOutMainPkgQty As Decimal
Private cOutMainWT As Decimal
Private cOutMainVol As Decimal
Private strSendAddr As String
Private strOutContractCode As String
Private strVenderNo As String
Private strVenderContactor As String
Private strVenderTel As String
Private strVenderFax As String
Private strVenderEmail As String
Private strCustomerContactor As String
Private strCustomerTel As String
Private strCustomerFax As String
Private strCustomerEmail As String
''' <summary>
''' Both bill links are set to -1 by ClearData. Delete treats an OrderBillID above zero as a real
''' link and only then asks WMSFunMain to recheck that bill.
''' </summary>
Private lOrderBillID As Int32
Private lHBillID As Int32
Private strOutMainDriveName As String
Private strOutMainDriveTel As String
Private strOutMainCarNum As String
Private lOutMainCarType As Int32
Private strBuyAgentNo As String
Private strBuyAgentContactor As String
Private strBuyAgentTel As String
Private strBuyAgentFax As String
Private strBuyAgentEmail As String
Private strBuyerName As String
Private strVenderContactorName As String
Private strBuyAgentName As String
Private strBuyAgentContactorName As String
Private strTruckCompanyName As String
Private strCustomerCode As String
Private strTransportCode As String
''' <summary>
''' Also -1 after ClearData. Its property setter is the one data setter besides the key that does
''' not track changes.
''' </summary>
Private lOutOrderBillID As Int32
Private strOutMainOrder As String
Private strOutBarCode As String
Private strInvoiceCode As String
Private lWMSInnerType As Int32
Private cOutMainFeeWT As Decimal
Private lOutMainPalletCount As Int32
Private strOutFeeGrpNo As String
Private lOutFeePayType As Int32

''' <summary>
''' The key setter does not call ChangeObjStatus, so assigning an ID neither marks the object
''' modified nor loads anything. LoadFromDB and Delete fall back to this value when called with a
''' negative key.
''' </summary>
Public Property OutMainID() As Int32
    Get
        Return lOutMainID
    End Get
    Set    
        lOutMainID = value
    End Set
End Property
''' <summary>
''' The tracked setters all follow this pattern: they act only when the value differs, so repeating
''' the current value leaves the edit state alone. A real change goes through ChangeObjStatus.
''' Example: after LoadFromDB, setting OutMainType from 2 to 2 keeps Obj_LoadFromDB, while 2 to 3
''' turns it into Obj_Modified.
''' </summary>
Public Property OutMainType() As Int32
    Get
        Return lOutMainType
    End Get
    Set        
        If lOutMainType <> value Then
            lOutMainType = value               
            ChangeObjStatus
        End If           
    End Set
End Property
''' <summary>
''' String setters compare with VB's &lt;&gt; on strings, which treats Nothing and an empty string
''' as equal. Assigning Nothing to an empty field is therefore not seen as a change, and the field
''' keeps its empty string.
''' </summary>
Public Property OutMainCode() As string
    Get
        Return strOutMainCode
    End Get
    Set        
        If strOutMainCode <> value Then
            strOutMainCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' Date fields use ClearData's placeholder as their empty value. GetUpdateSQL and GetInsertSQL
''' write them as quoted 'yyyy-MM-dd HH:mm:ss' text, so the placeholder is stored in the column
''' rather than NULL.
''' </summary>
Public Property OutMainDate() As Date
    Get
        Return dtOutMainDate
    End Get
    Set        
        If dtOutMainDate <> value Then
            dtOutMainDate = value               
            ChangeObjStatus
        End If           
    End Set
End Property
''' <summary>
''' OutMainTime is a separate text column. OutMainDate is written with its own time part by the SQL
''' builders, and this class does not keep the two in step.
''' </summary>
Public Property OutMainTime() As string
    Get
        Return strOutMainTime
    End Get
    Set        
        If strOutMainTime <> value Then
            strOutMainTime = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' OutMainQuantity, OutMainPkgQty, OutMainVol, OutMainWT and, when enabled, OutMainPalletCount are
''' the columns CheckTotal recomputes from the items in the database. CheckTotal does not refresh
''' these fields on an object already in memory.
''' </summary>
Public Property OutMainQuantity() As Decimal
    Get
        Return cOutMainQuantity
    End Get
    Set        
        If cOutMainQuantity <> value Then
            cOutMainQuantity = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainStatus() As Int32
    Get
        Return lOutMainStatus
    End Get
    Set        
        If lOutMainStatus <> value Then
            lOutMainStatus = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainNote() As string
    Get
        Return strOutMainNote
    End Get
    Set        
        If strOutMainNote <> value Then
            strOutMainNote = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutPersonNo() As string
    Get
        Return strOutPersonNo
    End Get
    Set        
        If strOutPersonNo <> value Then
            strOutPersonNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property DeparmentNo() As string
    Get
        Return strDeparmentNo
    End Get
    Set        
        If strDeparmentNo <> value Then
            strDeparmentNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CommitFlag() As Int32
    Get
        Return lCommitFlag
    End Get
    Set        
        If lCommitFlag <> value Then
            lCommitFlag = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property CommitDate() As Date
    Get
        Return dtCommitDate
    End Get
    Set        
        If dtCommitDate <> value Then
            dtCommitDate = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property CommitPersonNo() As string
    Get
        Return strCommitPersonNo
    End Get
    Set        
        If strCommitPersonNo <> value Then
            strCommitPersonNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property ConfirmFlag() As Int32
    Get
        Return lConfirmFlag
    End Get
    Set        
        If lConfirmFlag <> value Then
            lConfirmFlag = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property ConfirmDate() As Date
    Get
        Return dtConfirmDate
    End Get
    Set        
        If dtConfirmDate <> value Then
            dtConfirmDate = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property ConfirmPersonNo() As string
    Get
        Return strConfirmPersonNo
    End Get
    Set        
        If strConfirmPersonNo <> value Then
            strConfirmPersonNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyerNo() As string
    Get
        Return strBuyerNo
    End Get
    Set        
        If strBuyerNo <> value Then
            strBuyerNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' MakeToInPreMain copies this value into the new pre-receipt's InPreCustomerNo, and the delete log
''' records it next to the warehouse number.
''' </summary>
Public Property OutCustomerNo() As string
    Get
        Return strOutCustomerNo
    End Get
    Set        
        If strOutCustomerNo <> value Then
            strOutCustomerNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property WareHouseNo() As string
    Get
        Return strWareHouseNo
    End Get
    Set        
        If strWareHouseNo <> value Then
            strWareHouseNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property MakingDate() As Date
    Get
        Return dtMakingDate
    End Get
    Set        
        If dtMakingDate <> value Then
            dtMakingDate = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property MakingPersonNo() As string
    Get
        Return strMakingPersonNo
    End Get
    Set        
        If strMakingPersonNo <> value Then
            strMakingPersonNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property DepartmentNo() As string
    Get
        Return strDepartmentNo
    End Get
    Set        
        If strDepartmentNo <> value Then
            strDepartmentNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' OutMainFlowNo and OutBarCode are the two values SubSetFlowNo fills with generated numbers while
''' they are still empty.
''' </summary>
Public Property OutMainFlowNo() As string
    Get
        Return strOutMainFlowNo
    End Get
    Set        
        If strOutMainFlowNo <> value Then
            strOutMainFlowNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutMainPkgQty() As Decimal
    Get
        Return cOutMainPkgQty
    End Get
    Set        
        If cOutMainPkgQty <> value Then
            cOutMainPkgQty = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainWT() As Decimal
    Get
        Return cOutMainWT
    End Get
    Set        
        If cOutMainWT <> value Then
            cOutMainWT = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainVol() As Decimal
    Get
        Return cOutMainVol
    End Get
    Set        
        If cOutMainVol <> value Then
            cOutMainVol = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property SendAddr() As string
    Get
        Return strSendAddr
    End Get
    Set        
        If strSendAddr <> value Then
            strSendAddr = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutContractCode() As string
    Get
        Return strOutContractCode
    End Get
    Set        
        If strOutContractCode <> value Then
            strOutContractCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property VenderNo() As string
    Get
        Return strVenderNo
    End Get
    Set        
        If strVenderNo <> value Then
            strVenderNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' The four vendor and four customer contact values are copied to the inbound pre-receipt by
''' MakeToInPreMain. The buy-agent contact values are not copied there.
''' </summary>
Public Property VenderContactor() As string
    Get
        Return strVenderContactor
    End Get
    Set        
        If strVenderContactor <> value Then
            strVenderContactor = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property VenderTel() As string
    Get
        Return strVenderTel
    End Get
    Set        
        If strVenderTel <> value Then
            strVenderTel = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property VenderFax() As string
    Get
        Return strVenderFax
    End Get
    Set        
        If strVenderFax <> value Then
            strVenderFax = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property VenderEmail() As string
    Get
        Return strVenderEmail
    End Get
    Set        
        If strVenderEmail <> value Then
            strVenderEmail = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CustomerContactor() As string
    Get
        Return strCustomerContactor
    End Get
    Set        
        If strCustomerContactor <> value Then
            strCustomerContactor = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CustomerTel() As string
    Get
        Return strCustomerTel
    End Get
    Set        
        If strCustomerTel <> value Then
            strCustomerTel = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CustomerFax() As string
    Get
        Return strCustomerFax
    End Get
    Set        
        If strCustomerFax <> value Then
            strCustomerFax = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CustomerEmail() As string
    Get
        Return strCustomerEmail
    End Get
    Set        
        If strCustomerEmail <> value Then
            strCustomerEmail = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' MakeToInPreMain carries this link over to the new pre-receipt. Delete reads it from a freshly
''' loaded copy to decide whether the order bill needs a recheck.
''' </summary>
Public Property OrderBillID() As Int32
    Get
        Return lOrderBillID
    End Get
    Set        
        If lOrderBillID <> value Then
            lOrderBillID = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property HBillID() As Int32
    Get
        Return lHBillID
    End Get
    Set        
        If lHBillID <> value Then
            lHBillID = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainDriveName() As string
    Get
        Return strOutMainDriveName
    End Get
    Set        
        If strOutMainDriveName <> value Then
            strOutMainDriveName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutMainDriveTel() As string
    Get
        Return strOutMainDriveTel
    End Get
    Set        
        If strOutMainDriveTel <> value Then
            strOutMainDriveTel = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutMainCarNum() As string
    Get
        Return strOutMainCarNum
    End Get
    Set        
        If strOutMainCarNum <> value Then
            strOutMainCarNum = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutMainCarType() As Int32
    Get
        Return lOutMainCarType
    End Get
    Set        
        If lOutMainCarType <> value Then
            lOutMainCarType = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property BuyAgentNo() As string
    Get
        Return strBuyAgentNo
    End Get
    Set        
        If strBuyAgentNo <> value Then
            strBuyAgentNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentContactor() As string
    Get
        Return strBuyAgentContactor
    End Get
    Set        
        If strBuyAgentContactor <> value Then
            strBuyAgentContactor = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentTel() As string
    Get
        Return strBuyAgentTel
    End Get
    Set        
        If strBuyAgentTel <> value Then
            strBuyAgentTel = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentFax() As string
    Get
        Return strBuyAgentFax
    End Get
    Set        
        If strBuyAgentFax <> value Then
            strBuyAgentFax = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentEmail() As string
    Get
        Return strBuyAgentEmail
    End Get
    Set        
        If strBuyAgentEmail <> value Then
            strBuyAgentEmail = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyerName() As string
    Get
        Return strBuyerName
    End Get
    Set        
        If strBuyerName <> value Then
            strBuyerName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property VenderContactorName() As string
    Get
        Return strVenderContactorName
    End Get
    Set        
        If strVenderContactorName <> value Then
            strVenderContactorName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentName() As string
    Get
        Return strBuyAgentName
    End Get
    Set        
        If strBuyAgentName <> value Then
            strBuyAgentName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property BuyAgentContactorName() As string
    Get
        Return strBuyAgentContactorName
    End Get
    Set        
        If strBuyAgentContactorName <> value Then
            strBuyAgentContactorName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property TruckCompanyName() As string
    Get
        Return strTruckCompanyName
    End Get
    Set        
        If strTruckCompanyName <> value Then
            strTruckCompanyName = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property CustomerCode() As string
    Get
        Return strCustomerCode
    End Get
    Set        
        If strCustomerCode <> value Then
            strCustomerCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' TransportCode and TruckCompanyName are both copied to the inbound pre-receipt. TransportCode
''' also appears in the delete log.
''' </summary>
Public Property TransportCode() As string
    Get
        Return strTransportCode
    End Get
    Set        
        If strTransportCode <> value Then
            strTransportCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' This setter assigns without comparing and without calling ChangeObjStatus. Changing
''' OutOrderBillID alone leaves a loaded object in Obj_LoadFromDB, even though GetUpdateSQL writes
''' the new value.
''' </summary>
Public Property OutOrderBillID() As Int32
    Get
        Return lOutOrderBillID
    End Get
    Set    
        lOutOrderBillID = value
    End Set
End Property
Public Property OutMainOrder() As string
    Get
        Return strOutMainOrder
    End Get
    Set        
        If strOutMainOrder <> value Then
            strOutMainOrder = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutBarCode() As string
    Get
        Return strOutBarCode
    End Get
    Set        
        If strOutBarCode <> value Then
            strOutBarCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property InvoiceCode() As string
    Get
        Return strInvoiceCode
    End Get
    Set        
        If strInvoiceCode <> value Then
            strInvoiceCode = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
''' <summary>
''' Copied as-is to the inbound pre-receipt's WMSInnerType by MakeToInPreMain.
''' </summary>
Public Property WMSInnerType() As Int32
    Get
        Return lWMSInnerType
    End Get
    Set        
        If lWMSInnerType <> value Then
            lWMSInnerType = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutMainFeeWT() As Decimal
    Get
        Return cOutMainFeeWT
    End Get
    Set        
        If cOutMainFeeWT <> value Then
            cOutMainFeeWT = value               
            ChangeObjStatus
        End If           
    End Set
End Property
''' <summary>
''' CheckTotal overwrites this column with a distinct-pallet count only when its system-value switch
''' is on.
''' </summary>
Public Property OutMainPalletCount() As Int32
    Get
        Return lOutMainPalletCount
    End Get
    Set        
        If lOutMainPalletCount <> value Then
            lOutMainPalletCount = value               
            ChangeObjStatus
        End If           
    End Set
End Property
Public Property OutFeeGrpNo() As string
    Get
        Return strOutFeeGrpNo
    End Get
    Set        
        If strOutFeeGrpNo <> value Then
            strOutFeeGrpNo = value   
            ChangeObjStatus            
        End If           
    End Set
End Property
Public Property OutFeePayType() As Int32
    Get
        Return lOutFeePayType
    End Get
    Set        
        If lOutFeePayType <> value Then
            lOutFeePayType = value               
            ChangeObjStatus
        End If           
    End Set
End Property

''' <summary>
''' Loads the row with the given key, or the row for the current OutMainID when the key is left at
''' -1. A negative effective key returns False at once, leaving the fields and error text unchanged.
''' On success the key becomes OutMainID and the state becomes Obj_LoadFromDB. A missing row, a
''' closed connection or a runtime error all reach L1, which wipes the fields so no half-loaded row
''' remains.
''' </summary>
Public Function LoadFromDB(Optional lKey As Int32 = -1) As Boolean
    Dim bResult As Boolean

    On Error GoTo L1

    ' Example: LoadFromDB() on a fresh object gets lKey -1 and takes lOutMainID. ClearData set
    ' that to -1, so the next line returns False.
    If lKey < 0 Then lKey = lOutMainID
    If lKey < 0 Then Return False 
    bResult = False
    If G_objService.DB_IsConnect() Then
        ' LoadDataFromDB fills every field except lOutMainID. That is why the key is stored here,
        ' only after it succeeds.
        If LoadDataFromDB(lKey) = False Then GoTo L1
        lOutMainID = lKey
        bResult = True
    Else        
        strErrorMsg = "没有数据库联结!"
        GoTo L1               
    End If

    ' Reached only on success. Marking the object as loaded lets later setter calls switch it to
    ' Obj_Modified.
    lObjStatus = SysObjStatusConstants.Obj_LoadFromDB
    Return bResult

' Shared failure exit for the GoTo jumps and for runtime errors under On Error. ClearData also
' resets lOutMainID to -1 and the state to Obj_NoSave, so a failed reload of an existing object
' loses its previous key.
L1:
    ClearData
    strErrorMsg=strErrorMsg & ErrorToString()
    Return False
End Function

''' <summary>
''' Deletes one outbound record and updates what points at it. In order, it loads a separate copy,
''' refuses when fee rows exist and deletes each outbound item. It then detaches the pre-outbound
''' record, deletes the header, detaches fee and sale rows and rechecks the order bill. Finally it
''' may recompute prices per cargo number, writes the log and clears this object. It returns True
''' only when the header delete succeeds. Steps that already ran before an error stay applied in the
''' database.
''' </summary>
Public Function Delete(lKey As Int32, Optional strDeleteNote As String = "") As Boolean
    Dim strOut, strSql As String
    Dim bResult As Boolean
    Dim rsTmp As Recordset
    Dim lOutPreMainID, lOutPreType As Int32

    strOut = ""
    On Error GoTo L1

    ' A negative key falls back to the loaded ID. When that is also -1, the call stops with an
    ' error message rather than an exception.
    If lKey < 0 Then lKey = lOutMainID
    If lKey < 0 Then            
        Delete = False
        strErrorMsg = "请输入编号!"
        Return False
    End If

    bResult = False
    If G_objService.DB_IsConnect() Then
        ' A separate instance is loaded so that its OrderBillID is still available after this
        ' object has been deleted and cleared. Loading it also confirms the row exists before
        ' anything is changed.
        Dim objTmp As WMSOutMain
        objTmp=new WMSOutMain
        objTmp.SetService(G_objService)
        If objTmp.LoadFromDB(lKey) = False Then
            strErrorMsg = "装载数据错误!" & objTmp.ErrorMessage
            Return False                        
        End If

        ' SubCheckDelete may reload this instance with lKey. From here on the fields describe the
        ' record being deleted, which SubMakeLogDelete relies on later.
        If SubCheckDelete(lKey) = False Then Return False
        ' Items are deleted before the header. A failing item stops the whole delete, and its
        ' error text replaces strErrorMsg.
        If SubDeleteSubItems(lKey) = False Then Return False
        lOutPreMainID=-1
        
        ' The linked pre-outbound ID is read before the unlink below, because after that update no
        ' WMSOutPreMain row points at lKey. It stays -1 when none is linked and is then passed to
        ' the price step and the log.
        rsTmp = G_objService.DB_ExecSelectSQL("Select OutPreMainID From WMSOutPreMain Where OutMainID=" & lKey, False)
        If rsTmp.EOF = False Then
            lOutPreMainID = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainID").Value)                      
        End If
        ' Sets the linked pre-outbound record to status 1 and detaches it by writing -1 into its
        ' OutMainID. The result of this update is not checked.
        G_objService.DB_ExecUpdateSQL("Update WMSOutPreMain set OutPreMainStatus=1,OutMainID=-1 where OutMainID='" & lKey & "'", False)

        strSql = "Delete From WMSOutMain Where OutMainID= " & lKey

        ' Only this header delete decides success. The two follow-up updates are sent as one batch
        ' separated by vbCrLf, and their result is not checked.
        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
            strSql ="Update SvcOrderFee Set OutMainID=-1 Where OutMainID=" & lKey & vbCrLf
            strSql =strSql & "Update WMSOpOutSale Set OutMainID=-1 Where OutMainID=" & lKey & vbCrLf
            G_objService.DB_ExecUpdateSQL(strSql, False)
            lObjStatus=SysObjStatusConstants.Obj_NoSave
            bResult = True
            
            ' Uses the copy loaded before deletion. OrderBillID values of zero or below, including
            ' the -1 default, skip the bill recheck.
            If objTmp.OrderBillID>0     Then
                Dim objFun As New WMSFunMain
                objFun.SetService(G_objService)
                objFun.MakeCheckOBLOut(0, objTmp.OrderBillID)
            End If
            
            ' System value 21041 works as a switch. When it reads above zero, MTMaterial is called
            ' for each distinct cargo number of the linked pre-outbound items.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041))>0 Then
                SubCacuAvgPri(lOutPreMainID)
            End If
            ' Logging runs before the ClearData at the end, so the log still sees the deleted
            ' record's fields.
            SubMakeLogDelete(lOutPreMainID, strDeleteNote)
        Else
            strErrorMsg = "删除数据错误!"
            GoTo L1
        End If
    
        bResult = True
    Else        
        strErrorMsg = "没有数据库联结!"
        GoTo L1   
    End If

    ' A successful delete ends with the object emptied: key -1 and state Obj_NoSave.
    ClearData
    Return bResult

' Unlike LoadFromDB's exit, this one does not clear the fields. After a failed delete the object
' still holds whatever record SubCheckDelete loaded.
L1:
    strErrorMsg = strErrorMsg & ErrorToString()
    Return False
End Function

''' <summary>
''' Deletes every WMSOutItem of the header through WMSOutItem.Delete, one at a time, so each item's
''' own delete rules run. One WMSOutItem instance is reused for all rows. On the first failure it
''' writes the item ID and error through Sys_WriteDebug and returns False, and items already deleted
''' stay deleted. A header with no items returns True.
''' </summary>
Private Function SubDeleteSubItems(lKey As Int32) As Boolean
    Dim objTmp As WMSOutItem
    Dim rs As Recordset

    objTmp=New WMSOutItem
    objTmp.SetService(G_objService)
    rs=G_objService.DB_ExecSelectSQL("Select OutItemID from WMSOutItem Where OutMainID=" & lKey,False)
    Do Until rs.EOF=True
        ' The field value is passed as the item key without an explicit conversion, which Option
        ' Strict Off allows.
        If objTmp.Delete(rs.Fields("OutItemID").Value)=False Then
            strErrorMsg=objTmp.ErrorMessage
            G_objService.Sys_WriteDebug("Delete_WMSOutMain_DeleteSubItems", "OutItemID=" & rs.Fields("OutItemID").Value & "  " & objTmp.ErrorMessage)            
            Return False
        End If
        
        rs.MoveNext
    Loop    
    Return True
End Function

''' <summary>
''' Reads the single row for lKey into the fields. Text goes through SB_MyTrim, numbers through
''' SB_MyVal and dates through DB_MyDate, so each column is converted by the service rather than
''' read raw. Returns False with the recordset closed when no row matches. A runtime error jumps to
''' L0, which appends the error text.
''' </summary>
Private Function LoadDataFromDB(lKey As Int32) As Boolean
    Dim rsTmp As Recordset    

    On Error GoTo L0

    LoadDataFromDB = False
    rsTmp = G_objService.DB_ExecSelectSQL("Select * From WMSOutMain Where OutMainID = " & lKey,False)
    If rsTmp.EOF=True Then
        LoadDataFromDB = False
        rsTmp.Close()
        Exit Function
    End If    
    ' The return value is set to True before the column copy. If a column read fails after this,
    ' L0 still returns False.
    LoadDataFromDB = True
    
	lOutMainType         = G_objService.SB_MyVal( rsTmp.Fields("OutMainType").Value )
	strOutMainCode       = G_objService.SB_MyTrim( rsTmp.Fields("OutMainCode").Value )
	dtOutMainDate        = G_objService.DB_MyDate( rsTmp.Fields("OutMainDate").Value )
	strOutMainTime       = G_objService.SB_MyTrim( rsTmp.Fields("OutMainTime").Value )
	cOutMainQuantity     = G_objService.SB_MyVal( rsTmp.Fields("OutMainQuantity").Value )
	lOutMainStatus       = G_objService.SB_MyVal( rsTmp.Fields("OutMainStatus").Value )
	strOutMainNote       = G_objService.SB_MyTrim( rsTmp.Fields("OutMainNote").Value )
	strOutPersonNo       = G_objService.SB_MyTrim( rsTmp.Fields("OutPersonNo").Value )
	strDeparmentNo       = G_objService.SB_MyTrim( rsTmp.Fields("DeparmentNo").Value )
	lCommitFlag          = G_objService.SB_MyVal( rsTmp.Fields("CommitFlag").Value )
	dtCommitDate         = G_objService.DB_MyDate( rsTmp.Fields("CommitDate").Value )
	strCommitPersonNo    = G_objService.SB_MyTrim( rsTmp.Fields("CommitPersonNo").Value )
	lConfirmFlag         = G_objService.SB_MyVal( rsTmp.Fields("ConfirmFlag").Value )
	dtConfirmDate        = G_objService.DB_MyDate( rsTmp.Fields("ConfirmDate").Value )
	strConfirmPersonNo   = G_objService.SB_MyTrim( rsTmp.Fields("ConfirmPersonNo").Value )
	strBuyerNo           = G_objService.SB_MyTrim( rsTmp.Fields("BuyerNo").Value )
	strOutCustomerNo     = G_objService.SB_MyTrim( rsTmp.Fields("OutCustomerNo").Value )
	strWareHouseNo       = G_objService.SB_MyTrim( rsTmp.Fields("WareHouseNo").Value )
	dtMakingDate         = G_objService.DB_MyDate( rsTmp.Fields("MakingDate").Value )
	strMakingPersonNo    = G_objService.SB_MyTrim( rsTmp.Fields("MakingPersonNo").Value )
	strDepartmentNo      = G_objService.SB_MyTrim( rsTmp.Fields("DepartmentNo").Value )
	strOutMainFlowNo     = G_objService.SB_MyTrim( rsTmp.Fields("OutMainFlowNo").Value )
	cOutMainPkgQty       = G_objService.SB_MyVal( rsTmp.Fields("OutMainPkgQty").Value )
	cOutMainWT           = G_objService.SB_MyVal( rsTmp.Fields("OutMainWT").Value )
	cOutMainVol          = G_objService.SB_MyVal( rsTmp.Fields("OutMainVol").Value )
	strSendAddr          = G_objService.SB_MyTrim( rsTmp.Fields("SendAddr").Value )
	strOutContractCode   = G_objService.SB_MyTrim( rsTmp.Fields("OutContractCode").Value )
	strVenderNo          = G_objService.SB_MyTrim( rsTmp.Fields("VenderNo").Value )
	strVenderContactor   = G_objService.SB_MyTrim( rsTmp.Fields("VenderContactor").Value )
	strVenderTel         = G_objService.SB_MyTrim( rsTmp.Fields("VenderTel").Value )
	strVenderFax         = G_objService.SB_MyTrim( rsTmp.Fields("VenderFax").Value )
	strVenderEmail       = G_objService.SB_MyTrim( rsTmp.Fields("VenderEmail").Value )
	strCustomerContactor = G_objService.SB_MyTrim( rsTmp.Fields("CustomerContactor").Value )
	strCustomerTel       = G_objService.SB_MyTrim( rsTmp.Fields("CustomerTel").Value )
	strCustomerFax       = G_objService.SB_MyTrim( rsTmp.Fields("CustomerFax").Value )
	strCustomerEmail     = G_objService.SB_MyTrim( rsTmp.Fields("CustomerEmail").Value )
	lOrderBillID         = G_objService.SB_MyVal( rsTmp.Fields("OrderBillID").Value )
	lHBillID             = G_objService.SB_MyVal( rsTmp.Fields("HBillID").Value )
	strOutMainDriveName  = G_objService.SB_MyTrim( rsTmp.Fields("OutMainDriveName").Value )
	strOutMainDriveTel   = G_objService.SB_MyTrim( rsTmp.Fields("OutMainDriveTel").Value )
	strOutMainCarNum     = G_objService.SB_MyTrim( rsTmp.Fields("OutMainCarNum").Value )
	lOutMainCarType      = G_objService.SB_MyVal( rsTmp.Fields("OutMainCarType").Value )
	strBuyAgentNo        = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentNo").Value )
	strBuyAgentContactor = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentContactor").Value )
	strBuyAgentTel       = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentTel").Value )
	strBuyAgentFax       = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentFax").Value )
	strBuyAgentEmail     = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentEmail").Value )
	strBuyerName         = G_objService.SB_MyTrim( rsTmp.Fields("BuyerName").Value )
	strVenderContactorName = G_objService.SB_MyTrim( rsTmp.Fields("VenderContactorName").Value )
	strBuyAgentName      = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentName").Value )
	strBuyAgentContactorName = G_objService.SB_MyTrim( rsTmp.Fields("BuyAgentContactorName").Value )
	strTruckCompanyName  = G_objService.SB_MyTrim( rsTmp.Fields("TruckCompanyName").Value )
	strCustomerCode      = G_objService.SB_MyTrim( rsTmp.Fields("CustomerCode").Value )
	strTransportCode     = G_objService.SB_MyTrim( rsTmp.Fields("TransportCode").Value )
	lOutOrderBillID      = G_objService.SB_MyVal( rsTmp.Fields("OutOrderBillID").Value )
	strOutMainOrder      = G_objService.SB_MyTrim( rsTmp.Fields("OutMainOrder").Value )
	strOutBarCode        = G_objService.SB_MyTrim( rsTmp.Fields("OutBarCode").Value )
	strInvoiceCode       = G_objService.SB_MyTrim( rsTmp.Fields("InvoiceCode").Value )
	lWMSInnerType        = G_objService.SB_MyVal( rsTmp.Fields("WMSInnerType").Value )
	cOutMainFeeWT        = G_objService.SB_MyVal( rsTmp.Fields("OutMainFeeWT").Value )
	lOutMainPalletCount  = G_objService.SB_MyVal( rsTmp.Fields("OutMainPalletCount").Value )
	strOutFeeGrpNo         = G_objService.SB_MyTrim( rsTmp.Fields("OutFeeGrpNo").Value )
	lOutFeePayType        = G_objService.SB_MyVal( rsTmp.Fields("OutFeePayType").Value )
    ' Closes the recordset on the success path. The no-row path above closes it too, so only L0
    ' needs the state check.
    rsTmp.Close()
    Return LoadDataFromDB

L0:
    strErrorMsg = strErrorMsg & ErrorToString()
    ' rsTmp is Nothing when the select itself failed, hence the check before Close.
    If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
    Return False
End Function

''' <summary>
''' Builds one UPDATE that rewrites every column from the current fields, keyed by lOutMainID. It
''' does not look at lObjStatus, so unchanged columns are written back too. Text values go through
''' SB_FormatSQLString inside single quotes, dates become quoted 'yyyy-MM-dd HH:mm:ss' text, and
''' integers and decimals are concatenated as they are. The last assignment has no trailing comma,
''' so a new column must go before it or the comma must move.
''' </summary>
Private Function GetUpdateSQL() As String
    Dim strSql As String

    strSql = "Update WMSOutMain Set "    
    strSql = strSql & "OutMainType=" & lOutMainType & ","    
    strSql = strSql & "OutMainCode='" & G_objService.SB_FormatSQLString(strOutMainCode) & "',"    
    strSql = strSql & "OutMainDate='" & Format(dtOutMainDate, "yyyy-MM-dd HH:mm:ss") & "',"    
    strSql = strSql & "OutMainTime='" & G_objService.SB_FormatSQLString(strOutMainTime) & "',"    
    strSql = strSql & "OutMainQuantity=" & cOutMainQuantity & ","    
    strSql = strSql & "OutMainStatus=" & lOutMainStatus & ","    
    strSql = strSql & "OutMainNote='" & G_objService.SB_FormatSQLString(strOutMainNote) & "',"    
    strSql = strSql & "OutPersonNo='" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"    
    strSql = strSql & "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"    
    strSql = strSql & "CommitFlag=" & lCommitFlag & ","    
    strSql = strSql & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"    
    strSql = strSql & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"    
    strSql = strSql & "ConfirmFlag=" & lConfirmFlag & ","    
    strSql = strSql & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"    
    strSql = strSql & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"    
    strSql = strSql & "BuyerNo='" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"    
    strSql = strSql & "OutCustomerNo='" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"    
    strSql = strSql & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"    
    strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"    
    strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"    
    strSql = strSql & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"    
    strSql = strSql & "OutMainFlowNo='" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"    
    strSql = strSql & "OutMainPkgQty=" & cOutMainPkgQty & ","    
    strSql = strSql & "OutMainWT=" & cOutMainWT & ","    
    strSql = strSql & "OutMainVol=" & cOutMainVol & ","    
    strSql = strSql & "SendAddr='" & G_objService.SB_FormatSQLString(strSendAddr) & "',"    
    strSql = strSql & "OutContractCode='" & G_objService.SB_FormatSQLString(strOutContractCode) & "',"    
    strSql = strSql & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"    
    strSql = strSql & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"    
    strSql = strSql & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"    
    strSql = strSql & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"    
    strSql = strSql & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"    
    strSql = strSql & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"    
    strSql = strSql & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"    
    strSql = strSql & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"    
    strSql = strSql & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"    
    strSql = strSql & "OrderBillID=" & lOrderBillID & ","    
    strSql = strSql & "HBillID=" & lHBillID & ","    
    strSql = strSql & "OutMainDriveName='" & G_objService.SB_FormatSQLString(strOutMainDriveName) & "',"    
    strSql = strSql & "OutMainDriveTel='" & G_objService.SB_FormatSQLString(strOutMainDriveTel) & "',"    
    strSql = strSql & "OutMainCarNum='" & G_objService.SB_FormatSQLString(strOutMainCarNum) & "',"    
    strSql = strSql & "OutMainCarType=" & lOutMainCarType & ","    
    strSql = strSql & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"    
    strSql = strSql & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"    
    strSql = strSql & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"    
    strSql = strSql & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"    
    strSql = strSql & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"    
    strSql = strSql & "BuyerName='" & G_objService.SB_FormatSQLString(strBuyerName) & "',"    
    strSql = strSql & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"    
    strSql = strSql & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"    
    strSql = strSql & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"    
    strSql = strSql & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"    
    strSql = strSql & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"    
    strSql = strSql & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"    
    strSql = strSql & "OutOrderBillID=" & lOutOrderBillID & ","    
    strSql = strSql & "OutMainOrder='" & G_objService.SB_FormatSQLString(strOutMainOrder) & "',"    
    strSql = strSql & "OutBarCode='" & G_objService.SB_FormatSQLString(strOutBarCode) & "',"    
    strSql = strSql & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"    
    strSql = strSql & "WMSInnerType=" & lWMSInnerType & ","    
    strSql = strSql & "OutMainFeeWT=" & cOutMainFeeWT & ","    
    strSql = strSql & "OutMainPalletCount=" & lOutMainPalletCount & ","    
    strSql = strSql & "OutFeeGrpNo='" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"    
    strSql = strSql & "OutFeePayType=" & lOutFeePayType & ""
    ' With lOutMainID still -1 after ClearData, the statement targets OutMainID=-1.
    strSql = strSql & " Where OutMainID=" & lOutMainID

    Return strSql
End Function

''' <summary>
''' Builds an INSERT for a new row from the current fields. The column list and the VALUES list are
''' assembled separately and match only by position, so adding or moving a column means editing both
''' lists at the same place. OutMainID is not listed, which leaves that column's value to the
''' database. Quoting and date formatting follow the same rules as GetUpdateSQL.
''' </summary>
Private Function GetInsertSQL() As String
    Dim strSql As String

    strSql = "Insert Into WMSOutMain ("    
    strSql = strSql & "OutMainType,"    
    strSql = strSql & "OutMainCode,"    
    strSql = strSql & "OutMainDate,"    
    strSql = strSql & "OutMainTime,"    
    strSql = strSql & "OutMainQuantity,"    
    strSql = strSql & "OutMainStatus,"    
    strSql = strSql & "OutMainNote,"    
    strSql = strSql & "OutPersonNo,"    
    strSql = strSql & "DeparmentNo,"    
    strSql = strSql & "CommitFlag,"    
    strSql = strSql & "CommitDate,"    
    strSql = strSql & "CommitPersonNo,"    
    strSql = strSql & "ConfirmFlag,"    
    strSql = strSql & "ConfirmDate,"    
    strSql = strSql & "ConfirmPersonNo,"    
    strSql = strSql & "BuyerNo,"    
    strSql = strSql & "OutCustomerNo,"    
    strSql = strSql & "WareHouseNo,"    
    strSql = strSql & "MakingDate,"    
    strSql = strSql & "MakingPersonNo,"    
    strSql = strSql & "DepartmentNo,"    
    strSql = strSql & "OutMainFlowNo,"    
    strSql = strSql & "OutMainPkgQty,"    
    strSql = strSql & "OutMainWT,"    
    strSql = strSql & "OutMainVol,"    
    strSql = strSql & "SendAddr,"    
    strSql = strSql & "OutContractCode,"    
    strSql = strSql & "VenderNo,"    
    strSql = strSql & "VenderContactor,"    
    strSql = strSql & "VenderTel,"    
    strSql = strSql & "VenderFax,"    
    strSql = strSql & "VenderEmail,"    
    strSql = strSql & "CustomerContactor,"    
    strSql = strSql & "CustomerTel,"    
    strSql = strSql & "CustomerFax,"    
    strSql = strSql & "CustomerEmail,"    
    strSql = strSql & "OrderBillID,"    
    strSql = strSql & "HBillID,"    
    strSql = strSql & "OutMainDriveName,"    
    strSql = strSql & "OutMainDriveTel,"    
    strSql = strSql & "OutMainCarNum,"    
    strSql = strSql & "OutMainCarType,"    
    strSql = strSql & "BuyAgentNo,"    
    strSql = strSql & "BuyAgentContactor,"    
    strSql = strSql & "BuyAgentTel,"    
    strSql = strSql & "BuyAgentFax,"    
    strSql = strSql & "BuyAgentEmail,"    
    strSql = strSql & "BuyerName,"    
    strSql = strSql & "VenderContactorName,"    
    strSql = strSql & "BuyAgentName,"    
    strSql = strSql & "BuyAgentContactorName,"    
    strSql = strSql & "TruckCompanyName,"    
    strSql = strSql & "CustomerCode,"    
    strSql = strSql & "TransportCode,"    
    strSql = strSql & "OutOrderBillID,"    
    strSql = strSql & "OutMainOrder,"    
    strSql = strSql & "OutBarCode,"    
    strSql = strSql & "InvoiceCode,"    
    strSql = strSql & "WMSInnerType,"    
    strSql = strSql & "OutMainFeeWT,"    
    strSql = strSql & "OutMainPalletCount,"    
    strSql = strSql & "OutFeeGrpNo,"    
    strSql = strSql & "OutFeePayType"
    ' Values start here, in the same order as the column names above.
    strSql = strSql & ") Values("
    strSql = strSql & lOutMainType & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainCode) & "',"
    strSql = strSql & "'" & Format(dtOutMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainTime) & "',"
    strSql = strSql & cOutMainQuantity & ","
    strSql = strSql & lOutMainStatus & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainNote) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
    strSql = strSql & lCommitFlag & ","
    strSql = strSql & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
    strSql = strSql & lConfirmFlag & ","
    strSql = strSql & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
    strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainFlowNo) & "',"
    strSql = strSql & cOutMainPkgQty & ","
    strSql = strSql & cOutMainWT & ","
    strSql = strSql & cOutMainVol & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSendAddr) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutContractCode) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
    strSql = strSql & lOrderBillID & ","
    strSql = strSql & lHBillID & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainDriveName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainDriveTel) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainCarNum) & "',"
    strSql = strSql & lOutMainCarType & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyerName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
    strSql = strSql & lOutOrderBillID & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutMainOrder) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutBarCode) & "',"
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
    strSql = strSql & lWMSInnerType & ","
    strSql = strSql & cOutMainFeeWT & ","
    strSql = strSql & lOutMainPalletCount & ","
    strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"
    strSql = strSql & lOutFeePayType & ""
    strSql = strSql & ")"
    
    Return strSql
End Function

''' <summary>
''' Resets every field to its empty value and sets the state to Obj_NoSave. The key and the three
''' bill links become -1, other numbers 0, text an empty string, and dates the placeholder date.
''' </summary>
Public Sub ClearData(Optional bCopy As Boolean = False)
   	lObjStatus = SysObjStatusConstants.Obj_NoSave
   	lOutMainID = -1
    lOutMainType = 0
    strOutMainCode = ""
    ' Under Option Strict Off the string literal is converted to a Date when it is assigned.
    dtOutMainDate = "1900-01-01"
    strOutMainTime = ""
    cOutMainQuantity = 0
    lOutMainStatus = 0
    strOutMainNote = ""
    strOutPersonNo = ""
    strDeparmentNo = ""
    lCommitFlag = 0
    dtCommitDate = "1900-01-01"
    strCommitPersonNo = ""
    lConfirmFlag = 0
    dtConfirmDate = "1900-01-01"
    strConfirmPersonNo = ""
    strBuyerNo = ""
    strOutCustomerNo = ""
    strWareHouseNo = ""
    dtMakingDate = "1900-01-01"
    strMakingPersonNo = ""
    strDepartmentNo = ""
    strOutMainFlowNo = ""
    cOutMainPkgQty = 0
    cOutMainWT = 0
    cOutMainVol = 0
    strSendAddr = ""
    strOutContractCode = ""
    strVenderNo = ""
    strVenderContactor = ""
    strVenderTel = ""
    strVenderFax = ""
    strVenderEmail = ""
    strCustomerContactor = ""
    strCustomerTel = ""
    strCustomerFax = ""
    strCustomerEmail = ""
    lOrderBillID = -1
    lHBillID = -1
    strOutMainDriveName = ""
    strOutMainDriveTel = ""
    strOutMainCarNum = ""
    lOutMainCarType = 0
    strBuyAgentNo = ""
    strBuyAgentContactor = ""
    strBuyAgentTel = ""
    strBuyAgentFax = ""
    strBuyAgentEmail = ""
    strBuyerName = ""
    strVenderContactorName = ""
    strBuyAgentName = ""
    strBuyAgentContactorName = ""
    strTruckCompanyName = ""
    strCustomerCode = ""
    strTransportCode = ""
    lOutOrderBillID = -1
    strOutMainOrder = ""
    strOutBarCode = ""
    strInvoiceCode = ""
    lWMSInnerType = 0
    cOutMainFeeWT = 0
    lOutMainPalletCount = 0
    strOutFeeGrpNo = ""
    lOutFeePayType = 0
End Sub

''' <summary>
''' The constructor's reset, so a new object starts in the same state as after ClearData.
''' </summary>
Private Sub SetDefaultNew()
	ClearData
End Sub

''' <summary>
''' Only Obj_LoadFromDB moves, and it moves to Obj_Modified. Edits to a new object stay Obj_NoSave,
''' edits after a save stay Obj_SaveToDB, and repeated edits stay Obj_Modified.
''' </summary>
Private Sub ChangeObjStatus()
    Select Case lObjStatus
    Case SysObjStatusConstants.Obj_NoSave
    Case SysObjStatusConstants.Obj_SaveToDB
    Case SysObjStatusConstants.Obj_LoadFromDB
        lObjStatus = SysObjStatusConstants.Obj_Modified
    Case SysObjStatusConstants.Obj_Modified
    End Select
End Sub

''' <summary>
''' Recomputes the stored header totals of record lKeyID from its WMSOutItem rows, in one UPDATE
''' with one subquery per column. It first loads a separate instance only to confirm the record
''' exists, and returns silently when that fails. The current object's fields are not touched, so a
''' caller holding this record in memory must reload it to see the new totals.
''' </summary>
Public Sub CheckTotal(lKeyID As Int32)
    Dim sSql As String
    Dim rd As WMSOutMain

    ' Loading into a separate WMSOutMain keeps the current object's fields and state unchanged.
    rd=New WMSOutMain
    rd.SetService(G_objService)
    If rd.LoadFromDB(lKeyID) = False Then Exit Sub
    ' ISNULL turns NULL item values into 0 inside each SUM; for example, item quantities 5, NULL
    ' and 3 give 8. With no items at all, SUM has no rows and yields NULL, which is what the
    ' column receives.
    sSql = "Update WMSOutMain Set OutMainQuantity=(Select SUM(ISNULL(OutItemQty, 0)) From WMSOutItem Where WMSOutItem.OutMainID=" & lKeyID & "),"
    sSql = sSql & "OutMainPkgQty=(Select SUM(ISNULL(OutPackageQty, 0)) From WMSOutItem Where WMSOutItem.OutMainID=" & lKeyID & "),"
    sSql = sSql & "OutMainVol=(Select SUM(ISNULL(OutItemTolVol, 0)) From WMSOutItem Where WMSOutItem.OutMainID=" & lKeyID & "),"
    sSql = sSql & "OutMainWT=(Select SUM(ISNULL(OutItemTolWT, 0)) From WMSOutItem Where WMSOutItem.OutMainID=" & lKeyID & ")"    
    ' Pallet counting is switched on when system value 21069 reads above zero. Otherwise
    ' OutMainPalletCount keeps its stored value.
    if G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21069))>0 Then
        ' Counts distinct pallets among the items by joining each item's PalletDtlID to
        ' WMSPalletDtl. Example: three items on pallet details belonging to pallets 7, 7 and 9
        ' give 2. Items without a matching pallet detail row drop out of the join.
        sSql=sSql & ",OutMainPalletCount=(Select count(Distinct WMSPalletDtl.PalletID) from WMSOutItem,WMSPalletDtl Where WMSOutItem.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutItem.OutMainID=" & lKeyID & ")"
    End If
    sSql = sSql & " Where WMSOutMain.OutMainID=" & lKeyID
    G_objService.DB_ExecUpdateSQL(sSql, False)
End Sub

''' <summary>
''' Fills the flow number and the barcode with generated numbers only when each is still empty, so
''' existing values are never replaced. The fields are assigned directly, which skips
''' ChangeObjStatus.
''' </summary>
Private Sub SubSetFlowNo()
    ' Reads .Length directly, relying on the field holding a string as ClearData leaves it.
    If strOutMainFlowNo.Length=0 Then Me.strOutMainFlowNo = G_objService.FL_GenerateFlowNo(1001, "")
    If strOutBarCode.Length=0 Then Me.strOutBarCode = G_objService.FL_GenerateFlowNo(1013, "")
End Sub

''' <summary>
''' Guards a delete. Keys of zero or below are refused, which is stricter than Delete's own test
''' that rejects only negatives. The record is reloaded into this instance unless it is already
''' loaded under the same key. The delete is then refused if any SvcOrderFee row still points at the
''' record.
''' </summary>
Private Function SubCheckDelete(lKey As Int32) As Boolean
    Dim rs As Recordset
    
    If lKey <= 0 Then
        strErrorMsg = "lOutMainID错误!"
        Return False    
    End If

    ' Example: an object loaded as 15 and then edited is Obj_Modified. Deleting 15 therefore
    ' reloads it from the database, and the unsaved edits are replaced.
    If (lObjStatus <> SysObjStatusConstants.Obj_LoadFromDB Or lKey <> lOutMainID) Then
        If LoadFromDB(lKey) = False Then
            strErrorMsg = "lOutMainID装载数据错误!"
            Return False    
        End If
    End If
    
    ' A single fee row is enough to block the delete. The message then says the outbound record
    ' has fee entries.
    rs = G_objService.DB_ExecSelectSQL("Select SvcOrderFee.OrderFeeID From SvcOrderFee Where OutMainID=" & lKey, False)            
    If rs.EOF=False Then
        strErrorMsg="此出库信息有费用记录,不能删除!"
        rs.Close
        Return False
    End If
    rs.Close
    Return True
End Function

''' <summary>
''' Creates a new WMSInPreMain from outbound record lOutMainID and returns its InPreMainID. It
''' returns -1 when the outbound record cannot be loaded or the header save fails. lCvtType picks
''' the item source: 0 copies the planned WMSOutPreItem lines, and any other value copies the actual
''' WMSOutItem lines joined to their WMSInItem. The parameter shadows the field of the same name,
''' and all work is done on new objects, so the current instance is neither read nor changed.
''' </summary>
Public Function MakeToInPreMain(lOutMainID As Int32,Optional lCvtType As Int32=0) As Int32
    Dim objOut As WMSOutMain
    Dim objInPre As WMSInPreMain
    Dim objInItem As WMSInPreItem
    
    objOut = New WMSOutMain
    objInPre=New WMSInPreMain
    objInItem = New WMSInPreItem

    objOut.SetService(G_objService)
    objInPre.SetService(G_objService)
    objInItem.SetService(G_objService)
    
    Dim objOutItem As New WMSOutPreItem
    objOutItem.SetService(G_objService)

    If objOut.LoadFromDB(lOutMainID) Then
        objInPre.OrderBillID = objOut.OrderBillID
        objInPre.InPreMainCode = objOut.OutMainCode
        ' All three header dates take the current time, not the outbound date.
        objInPre.InPreMainDate = Now
        ' The making person and the department come from LG_GetParaStr with keys 101 and 100, not
        ' from the outbound record.
        objInPre.MakingPersonNo = G_objService.LG_GetParaStr(101) 
        objInPre.MakingDate = Now
        objInPre.OrderInDate = Now
        objInPre.VenderContactor = objOut.VenderContactor
        objInPre.VenderTel = objOut.VenderTel
        objInPre.VenderFax = objOut.VenderFax
        objInPre.VenderEmail = objOut.VenderEmail
        objInPre.CustomerContactor = objOut.CustomerContactor
        objInPre.CustomerTel = objOut.CustomerTel
        objInPre.CustomerFax = objOut.CustomerFax
        objInPre.CustomerEmail = objOut.CustomerEmail
        objInPre.WareHouseNo = objOut.WareHouseNo
        ' Type, status, note, customer number and contract code carry over under their inbound
        ' names.
        objInPre.InPreMainType = objOut.OutMainType
        objInPre.InPreMainStatus = objOut.OutMainStatus
        objInPre.InPreMainNote = objOut.OutMainNote
        objInPre.InPreCustomerNo = objOut.OutCustomerNo
        objInPre.InPreContractCode = objOut.OutContractCode
        objInPre.DepartmentNo = G_objService.LG_GetParaStr(100)
        objInPre.InPreMainPkgQty = objOut.OutMainPkgQty
        objInPre.TransportCode=objOut.TransportCode
        objInPre.TruckCompanyName=objOut.TruckCompanyName
        objInPre.WMSInnerType = objOut.WMSInnerType
        ' Items need the header's InPreMainID, so they are copied only after the header save
        ' succeeds. The ID is read from objInPre after SaveToDB, for the item links and for the
        ' return value.
        If objInPre.SaveToDB() Then
            If lCvtType=0 Then
                Dim rs As Recordset
                Dim strSql As String
                ' Planned lines are found by their own OutMainID column, not through the
                ' pre-outbound header.
                strSql = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutMainID=" & lOutMainID
                rs = G_objService.DB_ExecSelectSQL(strSql,False)
                Do While rs.EOF=False
                    ' A line that fails to load is skipped, and the loop moves on to the next one.
                    If objOutItem.LoadFromDB(rs.Fields("OutPreItemID").Value) Then
                        ' One WMSInPreItem object is reused for every line. Clearing it at the top
                        ' of each pass keeps the previous line's values out of the next one.
                        objInItem.ClearData
                        objInItem.InPreItemQty = objOutItem.OutPreItemQty
                        objInItem.InPreMainID = objInPre.InPreMainID
                        objInItem.InPreItemColor = objOutItem.OutPreItemColor
                        objInItem.InPreItemCode = objOutItem.OutPreItemCode
                        objInItem.InPreItemHSCode = objOutItem.OutPreItemHSCode
                        objInItem.InPreItemCargoNo = objOutItem.OutPreItemCargoNo
                        objInItem.InPreItemStyleNo = objOutItem.OutPreItemStyleNo
                        objInItem.InPreItemCodeNo = objOutItem.OutPreItemCodeNo
                        objInItem.InPreItemMatch1No = objOutItem.OutPreItemMatch1No
                        objInItem.InPreItemMatch2No = objOutItem.OutPreItemMatch2No
                        objInItem.InPreItemMatch3No = objOutItem.OutPreItemMatch3No
                        objInItem.InPreItemMatch4No = objOutItem.OutPreItemMatch4No
                        objInItem.InPreItemMatch5No = objOutItem.OutPreItemMatch5No
                        objInItem.InPreItemMatch6No = objOutItem.OutPreItemMatch6No
                        objInItem.InPreItemMatch7No = objOutItem.OutPreItemMatch7No
                        objInItem.InPreItemCargoName = objOutItem.OutPreItemCargoName
                        ' Both InPrePCSPerPallet and InPreQtyPerPackage take OutPreQtyPerPackage
                        ' in this branch.
                        objInItem.InPrePCSPerPallet = objOutItem.OutPreQtyPerPackage
                        objInItem.InPreItemLength = objOutItem.OutPreItemLength
                        objInItem.InPreItemHeight = objOutItem.OutPreItemHeight
                        objInItem.InPreItemWidth = objOutItem.OutPreItemWidth
                        objInItem.InPreItemVolumn = objOutItem.OutPreItemVolumn
                        objInItem.InPreItemWeight = objOutItem.OutPreItemWeight
                        objInItem.InPreQtyPerPackage = objOutItem.OutPreQtyPerPackage
                        objInItem.InPreItemPri = objOutItem.OutPreItemPri
                        objInItem.InPreItemAmount = objInItem.InPreItemPri * objInItem.InPrePackageQty
                        objInItem.InPreItemTolVol = objInItem.InPreItemVolumn * objInItem.InPrePackageQty
                        objInItem.InPreItemTolWt = objInItem.InPreItemWeight * objInItem.InPrePackageQty
                        ' InPreItemOut1ID keeps the source line's ID: an OutPreItemID here, an
                        ' OutItemID in the other branch.
                        objInItem.InPreItemOut1ID=objOutItem.OutPreItemID
                        objInItem.SaveToDB()                                                
                    End If
                    rs.MoveNext
                Loop        
            Else
                Dim rs As Recordset
                Dim strSql As String
                ' The join keeps only outbound items whose InItemID matches an inbound item.
                ' Color, item code, HS code, cargo name, dimensions, weight and per-package
                ' quantity come from WMSInItem. Quantities, price, cargo, style and code numbers,
                ' and the match numbers come from the outbound row.
                strSql="SELECT * FROM WMSOutItem,WMSInItem WHERE " & _
                    " WMSOutItem.InItemID=WMSInItem.InItemID And WMSOutItem.OutMainID=" & lOutMainID
                rs = G_objService.DB_ExecSelectSQL(strSql,False)
                Do While rs.EOF=False                    
                    objInItem.ClearData
                    objInItem.InPreMainID = objInPre.InPreMainID
                    objInItem.InPreItemQty = G_objService.SB_MyVal(rs.Fields("OutItemQty").Value)
                    objInItem.InPrePackageQty = G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                    objInItem.InPreItemColor = G_objService.SB_MyTrim(rs.Fields("InItemColor").Value)
                    objInItem.InPreItemCode = G_objService.SB_MyTrim(rs.Fields("InItemCode").Value)
                    objInItem.InPreItemHSCode = G_objService.SB_MyTrim(rs.Fields("InItemHSCode").Value)
                    objInItem.InPreItemCargoNo = G_objService.SB_MyTrim(rs.Fields("OutItemCargoNo").Value)
                    objInItem.InPreItemStyleNo = G_objService.SB_MyTrim(rs.Fields("OutItemStyleNo").Value)
                    objInItem.InPreItemCodeNo = G_objService.SB_MyTrim(rs.Fields("OutItemCodeNo").Value)
                    objInItem.InPreItemMatch1No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch1No").Value)
                    objInItem.InPreItemMatch2No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch2No").Value)
                    objInItem.InPreItemMatch3No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch3No").Value)
                    objInItem.InPreItemMatch4No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch4No").Value)
                    objInItem.InPreItemMatch5No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch5No").Value)
                    objInItem.InPreItemMatch6No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch6No").Value)
                    objInItem.InPreItemMatch7No = G_objService.SB_MyTrim(rs.Fields("OutItemMatch7No").Value)
                    objInItem.InPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("InItemCargoName").Value)
                    objInItem.InPrePCSPerPallet = G_objService.SB_MyVal(rs.Fields("InItemPCSPerPallet").Value)
                    objInItem.InPreItemLength = G_objService.SB_MyVal(rs.Fields("InItemLength").Value)
                    objInItem.InPreItemHeight = G_objService.SB_MyVal(rs.Fields("InItemHeight").Value)
                    objInItem.InPreItemWidth = G_objService.SB_MyVal(rs.Fields("InItemWidth").Value)
                    objInItem.InPreItemVolumn = G_objService.SB_MyVal(rs.Fields("InItemVolumn").Value)
                    objInItem.InPreItemWeight = G_objService.SB_MyVal(rs.Fields("InItemWeight").Value)
                    objInItem.InPreQtyPerPackage = G_objService.SB_MyVal(rs.Fields("InQtyPerPackage").Value)
                    objInItem.InPreItemPri = G_objService.SB_MyVal(rs.Fields("OutItemPri").Value)
                    ' Totals use the outbound package count as the multiplier. Example: OutItemPri
                    ' 2.5, InItemVolumn 0.3, InItemWeight 12 and OutPackageQty 4 give amount 10,
                    ' total volume 1.2 and total weight 48.
                    objInItem.InPreItemAmount = G_objService.SB_MyVal(rs.Fields("OutItemPri").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                    objInItem.InPreItemTolVol = G_objService.SB_MyVal(rs.Fields("InItemVolumn").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                    objInItem.InPreItemTolWt = G_objService.SB_MyVal(rs.Fields("InItemWeight").Value) * G_objService.SB_MyVal(rs.Fields("OutPackageQty").Value)
                    ' ProductionDate and InPreItemStatus are copied only in this branch, from the
                    ' joined inbound item.
                    objInItem.ProductionDate = G_objService.DB_MyDate( rs.Fields("ProductionDate").Value )
                    objInItem.InPreItemStatus = G_objService.SB_MyVal( rs.Fields("InItemStatus").Value )
                    objInItem.InPreItemOut1ID=G_objService.SB_MyVal(rs.Fields("OutItemID").Value)
                    objInItem.SaveToDB()
                    rs.MoveNext
                Loop        
            End If
            Return objInPre.InPreMainID
        End If                
    End If
    Return -1
End Function

''' <summary>
''' Writes the delete log through G_MakeLogWMS from this object's fields, which still describe the
''' deleted record because Delete calls this before ClearData. The first entry packs IDs, type,
''' codes, dates, warehouse, customer, quantity and department into one '|'-separated text. A second
''' entry with strDeleteNote is written only when a note was given. Both entries pass the order
''' bill, pre-outbound and outbound IDs in the log's ID arguments.
''' </summary>
Private sub SubMakeLogDelete(lOutPreMainID As Int32, strDeleteNote As String)
    Dim strLog As String

    ' Example of the opening text: ID 15, bill links 8 and -1 and type 2 give '(Delete WMSOutMain)
    ' -- IDs:15,8,-1| OutMainType=2|'.
    strLog = "(Delete WMSOutMain) -- IDs:" & Trim(lOutMainID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & _
            "| OutMainType=" & lOutMainType & "|"     
    strLog = strLog & " InMainCode=" & Trim(strOutMainCode) & "," & Trim(strTransportCode) & "," & Trim(strCustomerCode) & _
            "| OutMainDate=" & dtOutMainDate & "|"
    strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
    strLog = strLog & " Object=" & Trim(strWareHouseNo) & "," & Trim(strOutCustomerNo) & "|"     
    strLog = strLog & " PCS=" & cOutMainQuantity & "|"
    strLog = strLog & " DepNo=" & Trim(strDepartmentNo) & "|"

    G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutMain, strLog, lOrderBillID, -1, -1, lOutPreMainID, lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
    ' Without a note there is no second entry; the first entry is written either way.
    if strDeleteNote.Length>0 Then
        strLog = "删除实际出库，原因" & strDeleteNote
        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutMain, strLog, lOrderBillID, -1, -1, lOutPreMainID, lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
    End If
End Sub

''' <summary>
''' Refills oFeeRule with the rules of group strFeeGrpNo whose InputFeeType is 202, sorted by
''' StkFromDayCount. The table is cleared first, so afterwards it holds only this group's rules. It
''' must already have the FeeTypeNo, StkFromDayCount, StkToDayCount, UnitPrice and InputFeeID
''' columns. SubMakeStkFeeMakePri walks the rows in order and needs the ascending sort to carry its
''' start day from one band into the next.
''' </summary>
Private Sub SubMakeStkFeeLoadRule(strFeeGrpNo As String, oFeeRule As DataTable)
    Dim rsRule As Recordset
    Dim drNew As DataRow
    
    oFeeRule.Rows.Clear
    ' The group number goes through SB_FormatSQLString because it is placed inside quotes in the
    ' query.
    rsRule = G_objService.DB_ExecSelectSQL("Select InputFeeID,InputFeeType,FeeTypeNo,UnitPrice,StkFromDayCount,StkToDayCount From TsInputFee Where InputFeeType=202 And FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGrpNo) & "' Order By StkFromDayCount", False)
    Do While rsRule.EOF = False
        drNew = oFeeRule.NewRow

        ' Only these five values are stored per row; InputFeeType is selected but not copied.
        drNew("FeeTypeNo") = G_objService.SB_MyTrim(rsRule.Fields("FeeTypeNo").Value)
        drNew("StkFromDayCount") = G_objService.SB_MyVal(rsRule.Fields("StkFromDayCount").Value)
        drNew("StkToDayCount") = G_objService.SB_MyVal(rsRule.Fields("StkToDayCount").Value)
        drNew("UnitPrice") = G_objService.SB_MyVal(rsRule.Fields("UnitPrice").Value)
        drNew("InputFeeID") = G_objService.SB_MyVal(rsRule.Fields("InputFeeID").Value)

        oFeeRule.Rows.Add(drNew)

        rsRule.MoveNext
    Loop    
End Sub

''' <summary>
''' Prices one row of rs against the day bands in oFeeRule and writes the result into oMakeItem. Day
''' counts run from the inbound date, which counts as day 1. lTmpBegin is the charge start day and
''' lTmpEnd the outbound day. Each band holding the start or the end adds UnitPrice × OutQty × days
''' for its part, plus one note line.
''' </summary>
Private Sub SubMakeStkFeeMakePri(oMakeItem As AWSvcMain.FunFeeItem, oFeeRule As DataTable, rs As Recordset)
    Dim dtInReal As Date
    Dim dtTakeDate As Date
    Dim dtEndDate As Date
    Dim cTmpQty, cTmpPri, cTolPri As Decimal
    Dim lTmpI, lTmpDay, lTmpBegin, lTmpEnd, lTmpCount, lTmpDay2 As Int32
    Dim strNote As String

    dtInReal = G_objService.DB_MyDate(rs.Fields("InMainDate").Value)
    dtTakeDate = G_objService.DB_MyDate(rs.Fields("FeeBeginDate").Value)            
    dtEndDate = G_objService.DB_MyDate(rs.Fields("FeeDbtCutDate").Value)            
    ' The charge start is FeeBeginDate, moved forward to FeeDbtCutDate when that is later. A
    ' result below the cutoff literal on the next line, such as ClearData's placeholder, counts as
    ' unset and is replaced by the inbound date.
    If dtTakeDate < dtEndDate Then dtTakeDate = dtEndDate
    If dtTakeDate < #1910-01-01# Then dtTakeDate = dtInReal

    ' dtEndDate is reused: from here on it holds the outbound date, no longer the cut date.
    dtEndDate = G_objService.DB_MyDate(rs.Fields("OutMainDate").Value)

    cTmpQty = G_objService.SB_MyVal(rs.Fields("OutQty").Value)
    ' Example: charging from the inbound date and leaving 45 days after it gives lTmpBegin = 1 and
    ' lTmpEnd = 46.
    lTmpBegin=DateDiff(DateInterval.Day, dtInReal, dtTakeDate)+1
    lTmpEnd=DateDiff(DateInterval.Day, dtInReal, dtEndDate)+1

    strNote=""    
    cTolPri=0
    cTmpPri = 0
    lTmpDay=0
    lTmpDay2=0
    lTmpCount=0
    ' Take bands 1–30 at 0.5 and 31–60 at 1, quantity 10, lTmpBegin 1 and lTmpEnd 46. Band 1 holds
    ' the start but not the end: 30 days, 0.5×10×30 = 150, then lTmpBegin becomes 31 and lTmpDay2
    ' becomes 30. Band 2 holds both, so it charges from start+30 to the outbound date: 16 days,
    ' 1×10×16 = 160. The total is 310 in two parts.
    For lTmpI=0 To oFeeRule.Rows.Count -1
        ' VB gives And precedence over Or, so the test is (start inside band) Or (end inside
        ' band). The Item values are Objects, compared late-bound under Option Strict Off.
        If lTmpBegin>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpBegin<=oFeeRule.Rows(lTmpI).Item("StkToDayCount") Or _
            lTmpEnd>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpEnd<=oFeeRule.Rows(lTmpI).Item("StkToDayCount") Then
            ' Start and end fall in the same band. It charges the days from the start date,
            ' shifted by lTmpDay2, through the outbound date inclusive.
            If lTmpBegin>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpBegin<=oFeeRule.Rows(lTmpI).Item("StkToDayCount") And lTmpEnd>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpEnd<=oFeeRule.Rows(lTmpI).Item("StkToDayCount") Then
                ' Example: with lTmpDay2 at 30, this part starts 30 days after dtTakeDate.
                lTmpDay= DateDiff(DateInterval.Day, DateAdd(DateInterval.Day,lTmpDay2,dtTakeDate), dtEndDate) +1
                cTmpPri=G_objService.SB_MyVal(oFeeRule.Rows(lTmpI).Item("UnitPrice"))
                cTolPri=cTolPri+cTmpPri*cTmpQty*lTmpDay

                strNote=strNote & Format(DateAdd(DateInterval.Day,lTmpDay2, dtTakeDate), "yyyy-MM-dd") & " 到 " & Format( dtEndDate, "yyyy-MM-dd") & "共" & lTmpDay & "天" & "(单价*数量*天:" & cTmpPri & "X" & cTmpQty & "X" & lTmpDay & "=" & cTmpPri*cTmpQty*lTmpDay & ")" & vbCrLf
                lTmpCount=lTmpCount+1
            End If
            ' Start inside the band but end beyond it. It charges up to the band's last day, then
            ' moves the start to the next day and keeps the band end in lTmpDay2 as the offset for
            ' the following part.
            If lTmpBegin>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpBegin<=oFeeRule.Rows(lTmpI).Item("StkToDayCount") AndAlso Not (lTmpBegin>=oFeeRule.Rows(lTmpI).Item("StkFromDayCount") And lTmpEnd<=oFeeRule.Rows(lTmpI).Item("StkToDayCount")) Then
                ' Example: start day 1 in band 1–30 gives 30 − 1 + 1 = 30 days.
                lTmpDay=oFeeRule.Rows(lTmpI).Item("StkToDayCount") - lTmpBegin +1
                cTmpPri=G_objService.SB_MyVal(oFeeRule.Rows(lTmpI).Item("UnitPrice"))
                cTolPri = cTolPri + G_objService.SB_MyVal(oFeeRule.Rows(lTmpI).Item("UnitPrice")) * cTmpQty * lTmpDay
                ' The note's end date is the inbound date plus StkToDayCount − 1, the band's last
                ' day when the inbound date is day 1.
                strNote=strNote & Format(DateAdd(DateInterval.Day,lTmpDay2, dtTakeDate), "yyyy-MM-dd") & " 到 " & Format(DateAdd(DateInterval.Day, oFeeRule.Rows(lTmpI).Item("StkToDayCount") - 1, dtInReal), "yyyy-MM-dd") & "共" & lTmpDay & "天" & "(单价*数量*天:" & G_objService.SB_MyVal(oFeeRule.Rows(lTmpI).Item("UnitPrice")) & "X" & cTmpQty & "X" & lTmpDay & "=" & cTmpPri*cTmpQty*lTmpDay & ")" & vbCrLf
                lTmpDay2=oFeeRule.Rows(lTmpI).Item("StkToDayCount")
                lTmpBegin = oFeeRule.Rows(lTmpI).Item("StkToDayCount") +1
                lTmpCount=lTmpCount+1
            End If
        End If            
    Next

    ' With more than one charged part, the item gets UnitPrice 1 and the whole amount in Unit;
    ' with one part, UnitPrice is that band's price. Example: two parts give UnitPrice 1 and Unit
    ' 310, while a 20-day stay inside band 1 gives UnitPrice 0.5 and Unit 100. When no band
    ' matches, both stay 0.
    If lTmpCount>1 Then
        oMakeItem.UnitPrice = 1
        oMakeItem.Unit=cTolPri
    Else
        oMakeItem.UnitPrice= cTmpPri
        oMakeItem.Unit=cTolPri
    End If
    ' FeeNote receives one line per charged part, each ending in vbCrLf.
    oMakeItem.FeeNote=strNote
End Sub

''' <summary>
''' Calls MTMaterial.MakeCacuAvtPri with 0 and the cargo number, once for each distinct cargo number
''' among the pre-outbound items of lMyOutPreMainID. Delete calls this only when its system-value
''' switch is on. When no pre-outbound record was linked, Delete passes -1, and the select then runs
''' with OutPreMainID=-1.
''' </summary>
Private Sub SubCacuAvgPri(lMyOutPreMainID As Int32)
    Dim objTmp As MTMaterial
    Dim rs As Recordset

    objTmp = New MTMaterial
    objTmp.SetService(G_objService)
    ' Distinct ensures one call per cargo number even when several lines share it.
    rs = G_objService.DB_ExecSelectSQL("Select Distinct OutPreItemCargoNo from WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID, False)
    Do While rs.EOF = False
        objTmp.MakeCacuAvtPri(0, G_objService.SB_MyTrim(rs.Fields("OutPreItemCargoNo").Value))
        
        rs.MoveNext
    Loop
End Sub 
End Class
