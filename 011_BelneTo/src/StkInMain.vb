' Maps one StkInMain table row to an object that tracks its own edit state and saves itself
' through the database service held in G_objService. LoadFromDB fills the fields straight from a
' Select and marks the object NORMAL. Each property setter that receives a different value calls
' ChangeObjStatus, which turns NORMAL into CHANGED. SaveToDB then inserts, updates or does nothing
' according to that status. A linked StkFeeItem is loaded with the row, saved before an insert so
' its ID can be stored, and deleted together with the row. The load, save and delete methods catch
' errors, append their text to ErrorMessage and return False, while OutStockWhole hands the items
' of several rows to StkInItem for stock-out.
Option Strict Off
Option explicit On
Imports Microsoft.VisualBasic.DateAndTime

Public Class StkInMain

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, CHANGED updates, NORMAL writes no row, and any other value is
    ''' reported as an error. ClearData and Delete set NEW, and successful loads and saves set
    ''' NORMAL.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Fixed messages overwrite this field, but every error handler appends the runtime error text
	''' to whatever is already here. No method clears it, so after a raised error an older message
	''' can still stand in front of the new text.
	''' </summary>
	Private strErrorMsg As String
	''' <summary>
	''' Fee record belonging to this row. It is recreated by the constructor, by ClearData and by
	''' loading a row with no fee ID, and it is loaded in place when the row has a fee ID.
	''' </summary>
	Private objFeeItem As StkFeeItem
	
	'属性变量
	Private lStkInMainID As Integer
	''' <summary>
	''' -1 is the empty value that ClearData gives this and the other ID fields. The SQL builders
	''' write that value as it is.
	''' </summary>
	Private lOrderStockID As Integer
	Private lOrderBillID As Integer
	Private lHBillID As Integer
	Private strStockCode As String
	Private strStkDetailCode As String
	Private strDepartmentNo As String
	Private strStkCustomerNo As String
	Private strStkSenderName As String
	Private strStkCustomerCode As String
	Private dtStkDtlDate As Date
	Private strStkDtlTime As String
	Private strStkDtlPersonNo As String
	Private lStkSubQuantity As Integer
	Private cStkSubWeight As Decimal
	Private cStkSubVolumn As Decimal
	Private cStkSubNetWeight As Decimal
	Private strStkSubPackage As String
	Private strStkSubPackageNo As String
	Private lStkSubStatus As Integer
	Private strStkSubDescrption As String
	Private strStkAddress As String
	Private strBadNote As String
	Private lPalletCount As Integer
	Private strTruckCode As String
	Private strCargoDetaiNote As String
	Private lTransFlag As Integer
	Private dtTransDate As Date
	Private strStkSubCargoName As String
	Private strStkSubMark As String
	Private strStkSubNote As String
	Private dtStkSubMakingDate As Date
	Private strStkSubPersonNo As String
	Private strOrderBillCode As String
	Private strStkSubDrvPerson As String
	Private strStkSubWeather As String
	Private lStkCargoDetailID As Integer
	Private strStkDRCode As String
	Private strStkPalletDetail As String
	Private strStkDrvPerNo As String
	Private cStkPreFee As Decimal
	Private cStkElseQty As Decimal
	Private cStkElseWht As Decimal
	Private cStkElseVol As Decimal
	''' <summary>
	''' A value above 0 makes LoadDataFromDB load the fee item. ClearData sets -1.
	''' </summary>
	Private lStkFeeItemID As Integer
	
    ''' <summary>
    ''' The fee item made here is replaced again by ClearData inside SetDefaultNew, so a new object
    ''' starts NEW, with StkInMainID -1 and blank fields.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        objFeeItem = New StkFeeItem

        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a connection. Otherwise G_objService is left as it
    ''' was and False is returned. Every database call in this class goes through G_objService, so
    ''' it must hold a connected service before LoadFromDB, SaveToDB, Delete or OutStockWhole run.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller force the status that SaveToDB acts on, with no check. For example, setting
    ''' NORMAL after edits makes the next SaveToDB write no row, and setting CHANGED makes it run an
    ''' update keyed on the current StkInMainID.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

	Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
	End Property

	''' <summary>
	''' SaveToDB saves fee data from this object. ClearData and loading a row without a fee ID
	''' replace it with a new one, so read this property again after those calls.
	''' </summary>
	Public ReadOnly Property Obj_FeeItem() As StkFeeItem
        Get
            Obj_FeeItem = objFeeItem
        End Get
	End Property

	''' <summary>
	''' Unlike the other settable properties, changing the key does not call ChangeObjStatus, so it
	''' never marks the object CHANGED. It supplies the default key for LoadFromDB, CopyFromDB and
	''' Delete, and the Where clause of updates.
	''' </summary>
	Public Property StkInMainID() As Integer
        Get
            StkInMainID = lStkInMainID
        End Get
        Set(ByVal Value As Integer)
            lStkInMainID = Value
        End Set
	End Property
	
    ''' <summary>
    ''' Every setter from here on follows the same rule: only a different value is stored and passed
    ''' to ChangeObjStatus. Assigning the current value again leaves a NORMAL object NORMAL, so
    ''' SaveToDB skips the update.
    ''' </summary>
    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' VB string comparison treats Nothing and an empty string as equal. Assigning Nothing to a
    ''' blank field is therefore not a change, and the field keeps its empty string.
    ''' </summary>
    Public Property StockCode() As String
        Get
            StockCode = strStockCode
        End Get
        Set(ByVal Value As String)
            If strStockCode <> Value Then
                strStockCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkDetailCode() As String
        Get
            StkDetailCode = strStkDetailCode
        End Get
        Set(ByVal Value As String)
            If strStkDetailCode <> Value Then
                strStkDetailCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkCustomerNo() As String
        Get
            StkCustomerNo = strStkCustomerNo
        End Get
        Set(ByVal Value As String)
            If strStkCustomerNo <> Value Then
                strStkCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSenderName() As String
        Get
            StkSenderName = strStkSenderName
        End Get
        Set(ByVal Value As String)
            If strStkSenderName <> Value Then
                strStkSenderName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkCustomerCode() As String
        Get
            StkCustomerCode = strStkCustomerCode
        End Get
        Set(ByVal Value As String)
            If strStkCustomerCode <> Value Then
                strStkCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SQL builders write only the date part, formatted yyyy-MM-dd, so a time of day set here
    ''' is not written to the table.
    ''' </summary>
    Public Property StkDtlDate() As Date
        Get
            StkDtlDate = dtStkDtlDate
        End Get
        Set(ByVal Value As Date)
            If dtStkDtlDate <> Value Then
                dtStkDtlDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkDtlTime() As String
        Get
            StkDtlTime = strStkDtlTime
        End Get
        Set(ByVal Value As String)
            If strStkDtlTime <> Value Then
                strStkDtlTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkDtlPersonNo() As String
        Get
            StkDtlPersonNo = strStkDtlPersonNo
        End Get
        Set(ByVal Value As String)
            If strStkDtlPersonNo <> Value Then
                strStkDtlPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On insert, SaveToDB also copies this value into StkElseQty as a Decimal; for example, 12
    ''' becomes 12 there.
    ''' </summary>
    Public Property StkSubQuantity() As Integer
        Get
            StkSubQuantity = lStkSubQuantity
        End Get
        Set(ByVal Value As Integer)
            If lStkSubQuantity <> Value Then
                lStkSubQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On insert, this value is copied unchanged into StkElseWht; for example, 3.5 stays 3.5.
    ''' </summary>
    Public Property StkSubWeight() As Decimal
        Get
            StkSubWeight = cStkSubWeight
        End Get
        Set(ByVal Value As Decimal)
            If cStkSubWeight <> Value Then
                cStkSubWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On insert, this value is copied unchanged into StkElseVol.
    ''' </summary>
    Public Property StkSubVolumn() As Decimal
        Get
            StkSubVolumn = cStkSubVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cStkSubVolumn <> Value Then
                cStkSubVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubNetWeight() As Decimal
        Get
            StkSubNetWeight = cStkSubNetWeight
        End Get
        Set(ByVal Value As Decimal)
            If cStkSubNetWeight <> Value Then
                cStkSubNetWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubPackage() As String
        Get
            StkSubPackage = strStkSubPackage
        End Get
        Set(ByVal Value As String)
            If strStkSubPackage <> Value Then
                strStkSubPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubPackageNo() As String
        Get
            StkSubPackageNo = strStkSubPackageNo
        End Get
        Set(ByVal Value As String)
            If strStkSubPackageNo <> Value Then
                strStkSubPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a column value written as a number. It is separate from ObjStatus and does not
    ''' affect which SQL SaveToDB runs.
    ''' </summary>
    Public Property StkSubStatus() As Integer
        Get
            StkSubStatus = lStkSubStatus
        End Get
        Set(ByVal Value As Integer)
            If lStkSubStatus <> Value Then
                lStkSubStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubDescrption() As String
        Get
            StkSubDescrption = strStkSubDescrption
        End Get
        Set(ByVal Value As String)
            If strStkSubDescrption <> Value Then
                strStkSubDescrption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkAddress() As String
        Get
            StkAddress = strStkAddress
        End Get
        Set(ByVal Value As String)
            If strStkAddress <> Value Then
                strStkAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadNote() As String
        Get
            BadNote = strBadNote
        End Get
        Set(ByVal Value As String)
            If strBadNote <> Value Then
                strBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletCount() As Integer
        Get
            PalletCount = lPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lPalletCount <> Value Then
                lPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Value As String)
            If strTruckCode <> Value Then
                strTruckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoDetaiNote() As String
        Get
            CargoDetaiNote = strCargoDetaiNote
        End Get
        Set(ByVal Value As String)
            If strCargoDetaiNote <> Value Then
                strCargoDetaiNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDate() As Date
        Get
            TransDate = dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubCargoName() As String
        Get
            StkSubCargoName = strStkSubCargoName
        End Get
        Set(ByVal Value As String)
            If strStkSubCargoName <> Value Then
                strStkSubCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubMark() As String
        Get
            StkSubMark = strStkSubMark
        End Get
        Set(ByVal Value As String)
            If strStkSubMark <> Value Then
                strStkSubMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubNote() As String
        Get
            StkSubNote = strStkSubNote
        End Get
        Set(ByVal Value As String)
            If strStkSubNote <> Value Then
                strStkSubNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubMakingDate() As Date
        Get
            StkSubMakingDate = dtStkSubMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtStkSubMakingDate <> Value Then
                dtStkSubMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubPersonNo() As String
        Get
            StkSubPersonNo = strStkSubPersonNo
        End Get
        Set(ByVal Value As String)
            If strStkSubPersonNo <> Value Then
                strStkSubPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillCode() As String
        Get
            OrderBillCode = strOrderBillCode
        End Get
        Set(ByVal Value As String)
            If strOrderBillCode <> Value Then
                strOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubDrvPerson() As String
        Get
            StkSubDrvPerson = strStkSubDrvPerson
        End Get
        Set(ByVal Value As String)
            If strStkSubDrvPerson <> Value Then
                strStkSubDrvPerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkSubWeather() As String
        Get
            StkSubWeather = strStkSubWeather
        End Get
        Set(ByVal Value As String)
            If strStkSubWeather <> Value Then
                strStkSubWeather = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to -1 rather than 0, so a blank record written to the table carries -1
    ''' in StkCargoDetailID.
    ''' </summary>
    Public Property StkCargoDetailID() As Integer
        Get
            StkCargoDetailID = lStkCargoDetailID
        End Get
        Set(ByVal Value As Integer)
            If lStkCargoDetailID <> Value Then
                lStkCargoDetailID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkDRCode() As String
        Get
            StkDRCode = strStkDRCode
        End Get
        Set(ByVal Value As String)
            If strStkDRCode <> Value Then
                strStkDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkPalletDetail() As String
        Get
            StkPalletDetail = strStkPalletDetail
        End Get
        Set(ByVal Value As String)
            If strStkPalletDetail <> Value Then
                strStkPalletDetail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkDrvPerNo() As String
        Get
            StkDrvPerNo = strStkDrvPerNo
        End Get
        Set(ByVal Value As String)
            If strStkDrvPerNo <> Value Then
                strStkDrvPerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkPreFee() As Decimal
        Get
            StkPreFee = cStkPreFee
        End Get
        Set(ByVal Value As Decimal)
            If cStkPreFee <> Value Then
                cStkPreFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value set here reaches the table only through an update. On insert, SaveToDB replaces it
    ''' with StkSubQuantity, and StkElseWht and StkElseVol are likewise replaced by weight and
    ''' volume.
    ''' </summary>
    Public Property StkElseQty() As Decimal
        Get
            StkElseQty = cStkElseQty
        End Get
        Set(ByVal Value As Decimal)
            If cStkElseQty <> Value Then
                cStkElseQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkElseWht() As Decimal
        Get
            StkElseWht = cStkElseWht
        End Get
        Set(ByVal Value As Decimal)
            If cStkElseWht <> Value Then
                cStkElseWht = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkElseVol() As Decimal
        Get
            StkElseVol = cStkElseVol
        End Get
        Set(ByVal Value As Decimal)
            If cStkElseVol <> Value Then
                cStkElseVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' During an insert, SaveToDB assigns the fee item's new ID through this setter. The object is
    ''' NEW at that point, so ChangeObjStatus leaves it NEW and the insert still runs.
    ''' </summary>
    Public Property StkFeeItemID() As Integer
        Get
            StkFeeItemID = lStkFeeItemID
        End Get
        Set(ByVal Value As Integer)
            If lStkFeeItemID <> Value Then
                lStkFeeItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	
	''' <summary>
	''' Loads the row for lKey, or for the object's own key when lKey is left at -1, and marks it
	''' NORMAL. If the key is still negative after that, it returns False with no message. Any
	''' failure, including a missing row, goes to ErrorHandler, which runs ClearData, so the object
	''' ends as a blank NEW record instead of keeping its old values.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'根据传入的KEY 值，装载数据

		On Error GoTo ErrorHandler
	
		If lKey < 0 Then
			lKey = lStkInMainID
		End If
		
		If lKey < 0 Then
			Exit Function
		End If
		
		
		LoadFromDB = False
		
		If G_objService.DB_IsConnect = True Then
			' LoadDataFromDB assigns the fields directly, bypassing the setters, so those
			' assignments cause no status change. NORMAL is set only after it succeeds.
			If LoadDataFromDB(lKey) Then
				
				' The key is stored only after a successful load. A failed load of another key
				' therefore never leaves the object pointing at that key, and ClearData then sets
				' -1.
				lStkInMainID = lKey
				
				LoadFromDB = True
			Else
				'装载失败，清空属性，初始化
				GoTo ErrorHandler
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHandler
		End If
		
		' Reached only on success. Because of NORMAL here, a SaveToDB called straight after a load
		' writes no row.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
		Exit Function
	
' Serves both raised errors and the explicit GoTo jumps above. In either case the object is
' cleared and the result stays False.
ErrorHandler:
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
    ''' <summary>
    ''' Turns the object into a template for a new row. When the key is its own and the object is
    ''' NORMAL, nothing is reloaded: the current fields are kept, the ID becomes -1 and the status NEW.
    ''' The next SaveToDB then inserts a row and gets a fresh key from the database.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '作用是根据传入的KEY值，装载数据，设定为新增状态。

        If lKey < 0 Then lKey = lStkInMainID

        '传入的KEY为负时，装载自己

        If lKey < 0 Then
            Exit Function
            '传入的KEY与自己原KEY相同，且为正常状态时。设置为新增状态。并改变已装载KEY。
        ElseIf lKey = lStkInMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL Then
            lStkInMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
            Return True
            '其他情况，装载数据。
        Else
            '装载数据成功的话，改变对象状态为新增，并设置已装载KEY为-1
            If LoadFromDB(lKey) Then
                ' Reached when lKey names another row, or the object's own key while the object is
                ' not NORMAL. The loaded values stay but the key is dropped, so a later SaveToDB
                ' inserts a copy instead of updating the source row. On a failed load, LoadFromDB
                ' has already cleared the object.
                lStkInMainID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True when the row and, if it has one,
    ''' the fee item were saved. The status moves to NORMAL only after the row SQL succeeds. Errors
    ''' append to ErrorMessage and return False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        SaveToDB = False

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                ' Order matters here: copy the units, save the fee item, then insert. The fee item
                ' must be saved first because its ID goes into the StkFeeItemID column of the
                ' insert. If that save fails, the insert does not run.
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
                    '备份单位
                    cStkElseQty = lStkSubQuantity
                    cStkElseWht = cStkSubWeight
                    cStkElseVol = cStkSubVolumn

                    '保存费用项目
                    objFeeItem.FeeItemType = 1
                    ' FeeItemType is set to 1 on every insert, whatever the caller set.
                    If objFeeItem.SaveToDB() Then
                        StkFeeItemID = objFeeItem.FeeItemID
                    Else
                        strErrorMsg = "保存费用项目错误!"
                        GoTo ErrorHandler
                    End If
                    strSQL = GetInsertSQL()
                    ' The returned value is taken as the new key. Only a value above 0 counts as
                    ' success; otherwise that value stays in StkInMainID and the status stays NEW.
                    lStkInMainID = G_objService.DB_GetInsertID(strSQL)
                    If lStkInMainID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
                        SaveToDB = True
                        ' Runs only after the key is known, passing 70, action 0 and the new key.
                        ' Updates pass action 1 and Delete passes action 2. The call's result does
                        ' not affect the return value.
                        Call ExecProcedure(70, 0, lStkInMainID, 0, "", "")

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
                    ' The update writes every column from the current fields, not only the changed
                    ' ones, and is keyed on StkInMainID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
                        SaveToDB = True
                        Call ExecProcedure(70, 1, lStkInMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
            ' After a successful insert the status is already NORMAL, so this block runs then as
            ' well and saves the fee item again. On the NORMAL path this is the only work done, so
            ' fee edits made through Obj_FeeItem are saved even when the row itself is unchanged.
            If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW And objFeeItem.FeeItemID > 0 Then
                '如果费用项目ID不为空，则保存之。
                If Not objFeeItem.SaveToDB() Then
                    SaveToDB = False
                    strErrorMsg = "保存费用项目错误!"
                    GoTo ErrorHandler
                End If
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString
    End Function
	
	''' <summary>
	''' Deletes the row for lKey, or for the object's own key when lKey is -1, together with its fee
	''' item. On success the object is cleared to a blank NEW record. On failure the fields are kept
	''' and False is returned with the message appended.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		'删除数据库记录
		Dim strSQL As String
		
		On Error GoTo ErrorHandler
		
		If lKey < 0 Then
			lKey = lStkInMainID
		End If
		
		Delete = False
		
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
            Delete = False
			Exit Function
		End If
		
		Delete = False
		
		If G_objService.DB_IsConnect = True Then
			
			' One batch of two statements joined by a line break. The fee item row is deleted
			' first because it is found through a join on the StkInMain row, which the second
			' statement then removes. In the reverse order the join would find nothing.
			strSQL = "Delete StkFeeItem From StkFeeItem,StkInMain Where StkInMain.StkFeeItemID=StkFeeItem.FeeItemID And (StkInMainID= " & lKey & ")" & vbCr & vbLf
			strSQL = strSQL & "Delete From StkInMain Where StkInMainID= " & lKey
			
			' Called before the delete SQL, while the row still exists, with action 2. It runs
			' even when the delete that follows fails.
			Call ExecProcedure(70, 2, lKey, 0, "", "")
			
			If G_objService.DB_ExecUpdateSQL(strSQL) Then
				' The status becomes NEW rather than DELETED, so afterwards the object counts as
				' unsaved and SaveToDB would insert it.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
			End If
			
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
		End If
		
		' Reached only on success. It resets every field, and the key becomes -1.
		ClearData()
		Exit Function
		
ErrorHandler: 
        Delete = False
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	''' <summary>
	''' Reads one row by key into the fields without going through the setters, so the status is not
	''' touched. When there is no row it returns False and every field is left unchanged. Otherwise
	''' True is set before the fields are read, and a raised error part way resets it to False,
	''' which can leave some fields from the new row and some from the old.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '作用是根据传入的KEY 值装载数据到对象成员

        On Error GoTo ErrorHandler
        Dim rsTmp As ADODB.Recordset
		
		rsTmp = G_objService.DB_ExecSelectSQL("Select * From StkInMain Where StkInMainID = " & lKey)
		If rsTmp.EOF Then
			LoadDataFromDB = False
			Exit Function
		Else
			LoadDataFromDB = True
		End If
		
		' SB_MyVal, SB_MyTrim and DB_MyDate turn each column value into the field's type. These
		' column names must match the table and the names used in GetInsertSQL and GetUpdateSQL.
		lOrderStockID = G_objService.SB_MyVal(rsTmp.Fields("OrderStockID").Value)
		lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
		lHBillID = G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
		strStockCode = G_objService.SB_MyTrim(rsTmp.Fields("StockCode").Value)
		strStkDetailCode = G_objService.SB_MyTrim(rsTmp.Fields("StkDetailCode").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
		strStkCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("StkCustomerNo").Value)
		strStkSenderName = G_objService.SB_MyTrim(rsTmp.Fields("StkSenderName").Value)
		strStkCustomerCode = G_objService.SB_MyTrim(rsTmp.Fields("StkCustomerCode").Value)
		dtStkDtlDate = G_objService.DB_MyDate(rsTmp.Fields("StkDtlDate").Value)
		strStkDtlTime = G_objService.SB_MyTrim(rsTmp.Fields("StkDtlTime").Value)
		strStkDtlPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("StkDtlPersonNo").Value)
		lStkSubQuantity = G_objService.SB_MyVal(rsTmp.Fields("StkSubQuantity").Value)
		cStkSubWeight = G_objService.SB_MyVal(rsTmp.Fields("StkSubWeight").Value)
		cStkSubVolumn = G_objService.SB_MyVal(rsTmp.Fields("StkSubVolumn").Value)
		cStkSubNetWeight = G_objService.SB_MyVal(rsTmp.Fields("StkSubNetWeight").Value)
		strStkSubPackage = G_objService.SB_MyTrim(rsTmp.Fields("StkSubPackage").Value)
		strStkSubPackageNo = G_objService.SB_MyTrim(rsTmp.Fields("StkSubPackageNo").Value)
		lStkSubStatus = G_objService.SB_MyVal(rsTmp.Fields("StkSubStatus").Value)
		strStkSubDescrption = G_objService.SB_MyTrim(rsTmp.Fields("StkSubDescrption").Value)
		strStkAddress = G_objService.SB_MyTrim(rsTmp.Fields("StkAddress").Value)
		strBadNote = G_objService.SB_MyTrim(rsTmp.Fields("BadNote").Value)
		lPalletCount = G_objService.SB_MyVal(rsTmp.Fields("PalletCount").Value)
		strTruckCode = G_objService.SB_MyTrim(rsTmp.Fields("TruckCode").Value)
		strCargoDetaiNote = G_objService.SB_MyTrim(rsTmp.Fields("CargoDetaiNote").Value)
		lTransFlag = G_objService.SB_MyVal(rsTmp.Fields("TransFlag").Value)
		dtTransDate = G_objService.DB_MyDate(rsTmp.Fields("TransDate").Value)
		strStkSubCargoName = G_objService.SB_MyTrim(rsTmp.Fields("StkSubCargoName").Value)
		strStkSubMark = G_objService.SB_MyTrim(rsTmp.Fields("StkSubMark").Value)
		strStkSubNote = G_objService.SB_MyTrim(rsTmp.Fields("StkSubNote").Value)
		dtStkSubMakingDate = G_objService.DB_MyDate(rsTmp.Fields("StkSubMakingDate").Value)
		strStkSubPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("StkSubPersonNo").Value)
		strOrderBillCode = G_objService.SB_MyTrim(rsTmp.Fields("OrderBillCode").Value)
		strStkSubDrvPerson = G_objService.SB_MyTrim(rsTmp.Fields("StkSubDrvPerson").Value)
		strStkSubWeather = G_objService.SB_MyTrim(rsTmp.Fields("StkSubWeather").Value)
		lStkCargoDetailID = G_objService.SB_MyVal(rsTmp.Fields("StkCargoDetailID").Value)
		strStkDRCode = G_objService.SB_MyTrim(rsTmp.Fields("StkDRCode").Value)
		strStkPalletDetail = G_objService.SB_MyTrim(rsTmp.Fields("StkPalletDetail").Value)
		strStkDrvPerNo = G_objService.SB_MyTrim(rsTmp.Fields("StkDrvPerNo").Value)
        cStkPreFee = G_objService.SB_MyVal(rsTmp.Fields("StkPreFee").Value)
		cStkElseQty = G_objService.SB_MyVal(rsTmp.Fields("StkElseQty").Value)
		cStkElseWht = G_objService.SB_MyVal(rsTmp.Fields("StkElseWht").Value)
		cStkElseVol = G_objService.SB_MyVal(rsTmp.Fields("StkElseVol").Value)
		lStkFeeItemID = G_objService.SB_MyVal(rsTmp.Fields("StkFeeItemID").Value)
		' The fee item is loaded only when the row points to one (ID above 0). Otherwise
		' objFeeItem is replaced by an empty one.
		If lStkFeeItemID > 0 Then
			' Loaded in place into the existing object. The result is not checked, so this method
			' still returns True when the fee load fails.
			objFeeItem.LoadFromDB(lStkFeeItemID)
		Else
			objFeeItem = New StkFeeItem
		End If
		Exit Function
		
ErrorHandler:
		LoadDataFromDB = False
		strErrorMsg = strErrorMsg & ErrorToString
		
	End Function
	
	''' <summary>
	''' Builds one Update that sets every column from the fields and keys the Where clause on
	''' StkInMainID. Strings pass through SB_formatSQLString and are quoted, dates become yyyy-MM-dd
	''' text, and numbers are concatenated as they are; for example, lOrderStockID of -1 gives
	''' OrderStockID=-1.
	''' </summary>
	Private Function GetUpdateSQL() As String
		'根据数据成员产生更新语句
		
		Dim strSQL As String
		
		strSQL = "Update StkInMain Set "
		strSQL = strSQL & "OrderStockID=" & lOrderStockID & ","
		strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
		strSQL = strSQL & "HBillID=" & lHBillID & ","
		strSQL = strSQL & "StockCode='" & G_objService.SB_formatSQLString(strStockCode) & "',"
		strSQL = strSQL & "StkDetailCode='" & G_objService.SB_formatSQLString(strStkDetailCode) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_formatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "StkCustomerNo='" & G_objService.SB_formatSQLString(strStkCustomerNo) & "',"
		strSQL = strSQL & "StkSenderName='" & G_objService.SB_formatSQLString(strStkSenderName) & "',"
		strSQL = strSQL & "StkCustomerCode='" & G_objService.SB_formatSQLString(strStkCustomerCode) & "',"
		strSQL = strSQL & "StkDtlDate='" & Format(dtStkDtlDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "StkDtlTime='" & G_objService.SB_formatSQLString(strStkDtlTime) & "',"
		strSQL = strSQL & "StkDtlPersonNo='" & G_objService.SB_formatSQLString(strStkDtlPersonNo) & "',"
		strSQL = strSQL & "StkSubQuantity=" & lStkSubQuantity & ","
		strSQL = strSQL & "StkSubWeight=" & cStkSubWeight & ","
		strSQL = strSQL & "StkSubVolumn=" & cStkSubVolumn & ","
		strSQL = strSQL & "StkSubNetWeight=" & cStkSubNetWeight & ","
		strSQL = strSQL & "StkSubPackage='" & G_objService.SB_formatSQLString(strStkSubPackage) & "',"
		strSQL = strSQL & "StkSubPackageNo='" & G_objService.SB_formatSQLString(strStkSubPackageNo) & "',"
		strSQL = strSQL & "StkSubStatus=" & lStkSubStatus & ","
		strSQL = strSQL & "StkSubDescrption='" & G_objService.SB_formatSQLString(strStkSubDescrption) & "',"
		strSQL = strSQL & "StkAddress='" & G_objService.SB_formatSQLString(strStkAddress) & "',"
		strSQL = strSQL & "BadNote='" & G_objService.SB_formatSQLString(strBadNote) & "',"
		strSQL = strSQL & "PalletCount=" & lPalletCount & ","
		strSQL = strSQL & "TruckCode='" & G_objService.SB_formatSQLString(strTruckCode) & "',"
		strSQL = strSQL & "CargoDetaiNote='" & G_objService.SB_formatSQLString(strCargoDetaiNote) & "',"
		strSQL = strSQL & "TransFlag=" & lTransFlag & ","
		strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "StkSubCargoName='" & G_objService.SB_formatSQLString(strStkSubCargoName) & "',"
		strSQL = strSQL & "StkSubMark='" & G_objService.SB_formatSQLString(strStkSubMark) & "',"
		strSQL = strSQL & "StkSubNote='" & G_objService.SB_formatSQLString(strStkSubNote) & "',"
		strSQL = strSQL & "StkSubMakingDate='" & Format(dtStkSubMakingDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "StkSubPersonNo='" & G_objService.SB_formatSQLString(strStkSubPersonNo) & "',"
		strSQL = strSQL & "OrderBillCode='" & G_objService.SB_formatSQLString(strOrderBillCode) & "',"
		strSQL = strSQL & "StkSubDrvPerson='" & G_objService.SB_formatSQLString(strStkSubDrvPerson) & "',"
		strSQL = strSQL & "StkSubWeather='" & G_objService.SB_formatSQLString(strStkSubWeather) & "',"
		strSQL = strSQL & "StkCargoDetailID=" & lStkCargoDetailID & ","
		strSQL = strSQL & "StkDRCode='" & G_objService.SB_formatSQLString(strStkDRCode) & "',"
		strSQL = strSQL & "StkPalletDetail='" & G_objService.SB_formatSQLString(strStkPalletDetail) & "',"
		strSQL = strSQL & "StkDrvPerNo='" & G_objService.SB_formatSQLString(strStkDrvPerNo) & "',"
		strSQL = strSQL & "StkPreFee=" & cStkPreFee & ","
		strSQL = strSQL & "StkElseQty=" & cStkElseQty & ","
		strSQL = strSQL & "StkElseWht=" & cStkElseWht & ","
		strSQL = strSQL & "StkElseVol=" & cStkElseVol & ","
		' The last column has no trailing comma before the Where clause, so a column added after
		' it must move the comma.
		strSQL = strSQL & "StkFeeItemID=" & lStkFeeItemID & ""
		
		' StkInMainID itself is never in the Set list, so an update cannot change the key.
		strSQL = strSQL & " Where StkInMainID=" & lStkInMainID
		
		GetUpdateSQL = strSQL
		
	End Function
	
	''' <summary>
	''' Builds the insert from the fields. StkInMainID is left out, and the key comes back from
	''' DB_GetInsertID. The column list and the value list are matched by position, so a field added
	''' to one must be added at the same place in the other, and also in GetUpdateSQL,
	''' LoadDataFromDB and ClearData.
	''' </summary>
	Private Function GetInsertSQL() As String
		'根据数据成员产生插入语句
		
        Dim strSQL As String
		strSQL = "Insert Into StkInMain ("
		strSQL = strSQL & "OrderStockID,"
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "HBillID,"
		strSQL = strSQL & "StockCode,"
		strSQL = strSQL & "StkDetailCode,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "StkCustomerNo,"
		strSQL = strSQL & "StkSenderName,"
		strSQL = strSQL & "StkCustomerCode,"
		strSQL = strSQL & "StkDtlDate,"
		strSQL = strSQL & "StkDtlTime,"
		strSQL = strSQL & "StkDtlPersonNo,"
		strSQL = strSQL & "StkSubQuantity,"
		strSQL = strSQL & "StkSubWeight,"
		strSQL = strSQL & "StkSubVolumn,"
		strSQL = strSQL & "StkSubNetWeight,"
		strSQL = strSQL & "StkSubPackage,"
		strSQL = strSQL & "StkSubPackageNo,"
		strSQL = strSQL & "StkSubStatus,"
		strSQL = strSQL & "StkSubDescrption,"
		strSQL = strSQL & "StkAddress,"
		strSQL = strSQL & "BadNote,"
		strSQL = strSQL & "PalletCount,"
		strSQL = strSQL & "TruckCode,"
		strSQL = strSQL & "CargoDetaiNote,"
		strSQL = strSQL & "TransFlag,"
		strSQL = strSQL & "TransDate,"
		strSQL = strSQL & "StkSubCargoName,"
		strSQL = strSQL & "StkSubMark,"
		strSQL = strSQL & "StkSubNote,"
		strSQL = strSQL & "StkSubMakingDate,"
		strSQL = strSQL & "StkSubPersonNo,"
		strSQL = strSQL & "OrderBillCode,"
		strSQL = strSQL & "StkSubDrvPerson,"
		strSQL = strSQL & "StkSubWeather,"
		strSQL = strSQL & "StkCargoDetailID,"
		strSQL = strSQL & "StkDRCode,"
		strSQL = strSQL & "StkPalletDetail,"
		strSQL = strSQL & "StkDrvPerNo,"
		strSQL = strSQL & "StkPreFee,"
		strSQL = strSQL & "StkElseQty,"
		strSQL = strSQL & "StkElseWht,"
		strSQL = strSQL & "StkElseVol,"
		strSQL = strSQL & "StkFeeItemID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lOrderStockID & ","
		strSQL = strSQL & lOrderBillID & ","
		strSQL = strSQL & lHBillID & ","
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStockCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkDetailCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSenderName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkCustomerCode) & "',"
		' Only the date part is written; the ClearData default becomes '1900-01-01' in the
		' statement.
		strSQL = strSQL & "'" & Format(dtStkDtlDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkDtlTime) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkDtlPersonNo) & "',"
		strSQL = strSQL & lStkSubQuantity & ","
		strSQL = strSQL & cStkSubWeight & ","
		strSQL = strSQL & cStkSubVolumn & ","
		strSQL = strSQL & cStkSubNetWeight & ","
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubPackage) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubPackageNo) & "',"
		strSQL = strSQL & lStkSubStatus & ","
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubDescrption) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkAddress) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strBadNote) & "',"
		strSQL = strSQL & lPalletCount & ","
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strTruckCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strCargoDetaiNote) & "',"
		strSQL = strSQL & lTransFlag & ","
		strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubCargoName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubMark) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubNote) & "',"
		strSQL = strSQL & "'" & Format(dtStkSubMakingDate, "yyyy-MM-dd") & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strOrderBillCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubDrvPerson) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkSubWeather) & "',"
		strSQL = strSQL & lStkCargoDetailID & ","
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkDRCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkPalletDetail) & "',"
		strSQL = strSQL & "'" & G_objService.SB_formatSQLString(strStkDrvPerNo) & "',"
		strSQL = strSQL & cStkPreFee & ","
		strSQL = strSQL & cStkElseQty & ","
		strSQL = strSQL & cStkElseWht & ","
		strSQL = strSQL & cStkElseVol & ","
		' This is the fee item ID that SaveToDB assigned just before building the insert.
		strSQL = strSQL & lStkFeeItemID & ""
		strSQL = strSQL & ")"
		
		GetInsertSQL = strSQL
		
	End Function
	
	''' <summary>
	''' Resets to a blank NEW record. For the ID fields, -1 means none, and 1900-01-01 is the empty
	''' date; that date is written as is if the object is saved. objFeeItem is replaced by an empty one;
	''' strErrorMsg is not touched. The fields are assigned directly, so no status rule applies.
	''' </summary>
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		
		'初始化对象成员，清除数据
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
        lStkInMainID = -1

		lOrderStockID = -1
		lOrderBillID = -1
		lHBillID = -1
		strStockCode = ""
		strStkDetailCode = ""
		strDepartmentNo = ""
		strStkCustomerNo = ""
		strStkSenderName = ""
		strStkCustomerCode = ""
		dtStkDtlDate = CDate("1900-01-01")
		strStkDtlTime = ""
		strStkDtlPersonNo = ""
		' Quantities, weights, volumes and amounts start at 0, while the ID fields start at -1.
		lStkSubQuantity = 0
		cStkSubWeight = 0
		cStkSubVolumn = 0
		cStkSubNetWeight = 0
		strStkSubPackage = ""
		strStkSubPackageNo = ""
		lStkSubStatus = 0
		strStkSubDescrption = ""
		strStkAddress = ""
		strBadNote = ""
		lPalletCount = 0
		strTruckCode = ""
		strCargoDetaiNote = ""
		lTransFlag = 0
		dtTransDate = CDate("1900-01-01")
		strStkSubCargoName = ""
		strStkSubMark = ""
		strStkSubNote = ""
		dtStkSubMakingDate = CDate("1900-01-01")
		strStkSubPersonNo = ""
		strOrderBillCode = ""
		strStkSubDrvPerson = ""
		strStkSubWeather = ""
		lStkCargoDetailID = -1
		strStkDRCode = ""
		strStkPalletDetail = ""
		strStkDrvPerNo = ""
		cStkPreFee = 0
		cStkElseQty = 0
		cStkElseWht = 0
		cStkElseVol = 0
		' On insert this is replaced by the fee item's new ID, so -1 reaches the table only
		' through an update.
		lStkFeeItemID = -1
		objFeeItem = New StkFeeItem

	End Sub
	
	''' <summary>
	''' Called only from the constructor.
	''' </summary>
	Private Sub SetDefaultNew()
		
		ClearData()
		
	End Sub
	
	''' <summary>
	''' Moves NORMAL to CHANGED on the first real edit and leaves every other status alone. For
	''' example, after LoadFromDB (NORMAL), giving StockCode a new value makes the object CHANGED,
	''' so SaveToDB updates. On a new object the status stays NEW, so SaveToDB inserts. Assigning
	''' the same value again never reaches here.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		'改变对象状态
		
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NEW
				'此状态不允许转换为其他状态
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
				'其他状态改变保持本状态
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
				'此状态不允许转换为其他状态
        End Select

    End Sub

    ''' <summary>
    ''' Collects the StkInItem IDs belonging to the given StkInMain IDs, passes them with lConBillID
    ''' and lOutType to StkInItem.OutStockWhole, and returns its result. It returns False without
    ''' querying when the ID list is empty, and False when the rows have no items. There is no error
    ''' handler, so database errors reach the caller. The object's own fields and status are neither
    ''' used nor changed.
    ''' </summary>
    Public Function OutStockWhole(ByVal strInMainIDs As String, ByVal lConBillID As Integer, Optional ByVal lOutType As Integer = 0) As Boolean
        '作用是将整进库单所有设备全部出库
        Dim i, l1 As Integer
        Dim strInMainID As String
        Dim strInItemIDs As String
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        Dim objItem As StkInItem

        '取得进库单的ID组
        l1 = G_objService.SB_SeperateGetCount(strInMainIDs, ",")
        For i = 1 To l1
            ' Each item passes through Val, so "3,7" gives " Or StkInMainID=3 Or StkInMainID=7",
            ' and a non-numeric item becomes StkInMainID=0.
            strInMainID = strInMainID & " Or StkInMainID=" & Val(G_objService.SB_SeperateGetItem(strInMainIDs, i, ","))
        Next i
        If strInMainID <> "" Then
            ' Drops the leading " Or" (three characters). For the example above this gives "(
            ' StkInMainID=3 Or StkInMainID=7)".
            strInMainID = "(" & Right(strInMainID, Len(strInMainID) - 3) & ")"
        Else
            Return False
        End If

        '取得进库物品的ID组
        strSQL = "Select StkInItemID from StkInItem"
        ' SB_AddSQLString joins the condition to the Select. The query must return the item ID as
        ' its first column, because only Fields(0) is read.
        strSQL = G_objService.SB_AddSQLString(strSQL, strInMainID)
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
        Do While Not rsTmp.EOF
            strInItemIDs = strInItemIDs & rsTmp.Fields(0).Value & ","
            rsTmp.MoveNext()
        Loop
        If strInItemIDs <> "" Then
            ' Removes the trailing comma; for example, "12,15," becomes "12,15".
            strInItemIDs = Left(strInItemIDs, Len(strInItemIDs) - 1)
        Else
            Return False
        End If

        '将物品全部出库
        objItem = New StkInItem
        ' The item object is given the same service before it is asked to do the stock-out.
        objItem.SetService(G_objService)

        Return objItem.OutStockWhole(strInItemIDs, lConBillID, lOutType)

    End Function

    Private Sub AfterSaveNew()

    End Sub
End Class
