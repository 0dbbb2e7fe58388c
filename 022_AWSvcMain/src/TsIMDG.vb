' Holds one row of the TsIMDG table as string fields keyed by UnIndex, and moves that row between
' memory and the database through G_objService, which SetService assigns. LoadFromDB reads a row
' through LoadDataFromDB. SaveToDB writes it back with the INSERT or UPDATE text built by
' GetInsertSQL or GetUpdateSQL, and Delete removes a row by key. The field lObjStatus decides what
' SaveToDB does. ClearData and CopyFromDB leave it NEW, a successful load or save sets it to
' LOADED, and any property setter that really changes a value moves LOADED to UPDATED through
' ChangeObjStatus. Failures do not raise; the methods return False and add text to ErrorMessage.
Imports ADODB

Public Class TsIMDG
    Inherits CalvoBex.SysBaseCargo 'Inherits the base class

    ''' <summary>
    ''' Persistence state read by SaveToDB. The code here sets only NEW, LOADED and UPDATED; DELETED
    ''' arrives only through the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text. Most paths append to it and only an empty key in Delete replaces it. No method
    ''' here resets it, including ClearData, so text from earlier failures stays ahead of later
    ''' text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key used in every WHERE clause and as the first INSERT value. It is the one field
    ''' whose setter does not call ChangeObjStatus.
    ''' </summary>
    Private strUnIndex As String
    Private strUnNo As String
    Private strProperShpName As String
    Private strPackingGrp As String
    Private strclassOrDiv As String
    Private strSubsidiaryRisk As String
    Private strClearLvQrt As String
    Private strSourcesOfHeat As String
    Private strFoodStuffs As String
    Private strExtendStowage As String
    Private strExtendClsOrDiv As String
    Private strExtendSegregate As String
    Private strFlashPoint As String
    Private strMarinePollute As String
    Private strSpecialProvate As String
    Private strLimitedQuantity As String
    Private strPackingInstruct As String
    Private strPackingProvide As String
    Private strIbcInstruct As String
    Private strIbc_Provide As String
    Private strTankInstructImo As String
    Private strTankInstructUn As String
    Private strTankInstructProvate As String
    Private strEMS As String
    Private strMFAG As String
    Private strStowageAndSegregate As String
    Private strStowageAndObservate As String
    Private strRestrictionPport As String
    Private strRestrictionOperator As String
    Private strRestrictionVessel As String
    Private strOtherrulePsa As String
    Private strOtherruleLpk As String
    Private strOtherruleCfr49 As String
    Private strOtherruleSrilanka As String
    Private strOtherruleRemark As String
    Private strIMDGCode As String

    ''' <summary>
    ''' The constructor clears all fields to empty strings and sets the status to NEW, so the first
    ''' SaveToDB on a fresh object issues an INSERT.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns the service only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before, and the load, save and delete methods all call through it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns directly without going through ChangeObjStatus, so a caller can force the
            ' next SaveToDB path; for example, setting UPDATED on a new object makes it issue an
            ' UPDATE instead of an INSERT.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public Property UnIndex() As String
        Get
            Return strUnIndex
        End Get
        Set(ByVal Value As String)
            ' Changing the key leaves the status alone. On a LOADED object, setting UnIndex to "B"
            ' and calling SaveToDB returns True without writing. On an UPDATED object, the UPDATE
            ' targets row "B". On a NEW object, the INSERT uses "B".
            strUnIndex = Value
        End Set
    End Property
    Public Property UnNo() As String
        Get
            Return strUnNo
        End Get
        Set(ByVal Value As String)
            ' Only a real change calls ChangeObjStatus. On a LOADED object, assigning the value it
            ' already holds keeps it LOADED, so SaveToDB stays a no-op. Assigning a different
            ' value moves it to UPDATED. Every setter below follows this pattern.
            If strUnNo <> Value Then
                strUnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProperShpName() As String
        Get
            Return strProperShpName
        End Get
        Set(ByVal Value As String)
            If strProperShpName <> Value Then
                strProperShpName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackingGrp() As String
        Get
            Return strPackingGrp
        End Get
        Set(ByVal Value As String)
            If strPackingGrp <> Value Then
                strPackingGrp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property classOrDiv() As String
        Get
            Return strclassOrDiv
        End Get
        Set(ByVal Value As String)
            If strclassOrDiv <> Value Then
                strclassOrDiv = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubsidiaryRisk() As String
        Get
            Return strSubsidiaryRisk
        End Get
        Set(ByVal Value As String)
            If strSubsidiaryRisk <> Value Then
                strSubsidiaryRisk = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClearLvQrt() As String
        Get
            Return strClearLvQrt
        End Get
        Set(ByVal Value As String)
            If strClearLvQrt <> Value Then
                strClearLvQrt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SourcesOfHeat() As String
        Get
            Return strSourcesOfHeat
        End Get
        Set(ByVal Value As String)
            If strSourcesOfHeat <> Value Then
                strSourcesOfHeat = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FoodStuffs() As String
        Get
            Return strFoodStuffs
        End Get
        Set(ByVal Value As String)
            If strFoodStuffs <> Value Then
                strFoodStuffs = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExtendStowage() As String
        Get
            Return strExtendStowage
        End Get
        Set(ByVal Value As String)
            If strExtendStowage <> Value Then
                strExtendStowage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExtendClsOrDiv() As String
        Get
            Return strExtendClsOrDiv
        End Get
        Set(ByVal Value As String)
            If strExtendClsOrDiv <> Value Then
                strExtendClsOrDiv = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExtendSegregate() As String
        Get
            Return strExtendSegregate
        End Get
        Set(ByVal Value As String)
            If strExtendSegregate <> Value Then
                strExtendSegregate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FlashPoint() As String
        Get
            Return strFlashPoint
        End Get
        Set(ByVal Value As String)
            If strFlashPoint <> Value Then
                strFlashPoint = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MarinePollute() As String
        Get
            Return strMarinePollute
        End Get
        Set(ByVal Value As String)
            If strMarinePollute <> Value Then
                strMarinePollute = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SpecialProvate() As String
        Get
            Return strSpecialProvate
        End Get
        Set(ByVal Value As String)
            If strSpecialProvate <> Value Then
                strSpecialProvate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LimitedQuantity() As String
        Get
            Return strLimitedQuantity
        End Get
        Set(ByVal Value As String)
            If strLimitedQuantity <> Value Then
                strLimitedQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackingInstruct() As String
        Get
            Return strPackingInstruct
        End Get
        Set(ByVal Value As String)
            If strPackingInstruct <> Value Then
                strPackingInstruct = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackingProvide() As String
        Get
            Return strPackingProvide
        End Get
        Set(ByVal Value As String)
            If strPackingProvide <> Value Then
                strPackingProvide = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IbcInstruct() As String
        Get
            Return strIbcInstruct
        End Get
        Set(ByVal Value As String)
            If strIbcInstruct <> Value Then
                strIbcInstruct = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Ibc_Provide() As String
        Get
            Return strIbc_Provide
        End Get
        Set(ByVal Value As String)
            If strIbc_Provide <> Value Then
                strIbc_Provide = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TankInstructImo() As String
        Get
            Return strTankInstructImo
        End Get
        Set(ByVal Value As String)
            If strTankInstructImo <> Value Then
                strTankInstructImo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TankInstructUn() As String
        Get
            Return strTankInstructUn
        End Get
        Set(ByVal Value As String)
            If strTankInstructUn <> Value Then
                strTankInstructUn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TankInstructProvate() As String
        Get
            Return strTankInstructProvate
        End Get
        Set(ByVal Value As String)
            If strTankInstructProvate <> Value Then
                strTankInstructProvate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EMS() As String
        Get
            Return strEMS
        End Get
        Set(ByVal Value As String)
            If strEMS <> Value Then
                strEMS = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MFAG() As String
        Get
            Return strMFAG
        End Get
        Set(ByVal Value As String)
            If strMFAG <> Value Then
                strMFAG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StowageAndSegregate() As String
        Get
            Return strStowageAndSegregate
        End Get
        Set(ByVal Value As String)
            If strStowageAndSegregate <> Value Then
                strStowageAndSegregate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StowageAndObservate() As String
        Get
            Return strStowageAndObservate
        End Get
        Set(ByVal Value As String)
            If strStowageAndObservate <> Value Then
                strStowageAndObservate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RestrictionPport() As String
        Get
            Return strRestrictionPport
        End Get
        Set(ByVal Value As String)
            If strRestrictionPport <> Value Then
                strRestrictionPport = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RestrictionOperator() As String
        Get
            Return strRestrictionOperator
        End Get
        Set(ByVal Value As String)
            If strRestrictionOperator <> Value Then
                strRestrictionOperator = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RestrictionVessel() As String
        Get
            Return strRestrictionVessel
        End Get
        Set(ByVal Value As String)
            If strRestrictionVessel <> Value Then
                strRestrictionVessel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherrulePsa() As String
        Get
            Return strOtherrulePsa
        End Get
        Set(ByVal Value As String)
            If strOtherrulePsa <> Value Then
                strOtherrulePsa = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherruleLpk() As String
        Get
            Return strOtherruleLpk
        End Get
        Set(ByVal Value As String)
            If strOtherruleLpk <> Value Then
                strOtherruleLpk = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherruleCfr49() As String
        Get
            Return strOtherruleCfr49
        End Get
        Set(ByVal Value As String)
            If strOtherruleCfr49 <> Value Then
                strOtherruleCfr49 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherruleSrilanka() As String
        Get
            Return strOtherruleSrilanka
        End Get
        Set(ByVal Value As String)
            If strOtherruleSrilanka <> Value Then
                strOtherruleSrilanka = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherruleRemark() As String
        Get
            Return strOtherruleRemark
        End Get
        Set(ByVal Value As String)
            If strOtherruleRemark <> Value Then
                strOtherruleRemark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Last of the tracked columns, written last in both the UPDATE and the INSERT text.
    ''' </summary>
    Public Property IMDGCode() As String
        Get
            Return strIMDGCode
        End Get
        Set(ByVal Value As String)
            If strIMDGCode <> Value Then
                strIMDGCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' When strKey is empty, the key falls back to UnIndex. If both are empty, the method returns
    ''' False before touching the data, the status or the error message. Every other failure runs
    ''' through L1, which wipes the object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then strKey = strUnIndex    'If Key is empty. Use the property in class
        If strKey = "" Then
            Return False
        End If

        Dim bResult As Boolean = False

        ' The connection is checked before the query, so a dropped connection gives the connection
        ' message instead of an ADO error from LoadDataFromDB.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(strKey) = True Then
                strUnIndex = strKey
                bResult = True
            Else
                'The record does not exist in database
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LOADED is set only after a successful read, so later edits move the object to UPDATED
        ' and SaveToDB then issues an UPDATE for this key.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED

        Return bResult
L1:
        ' A failed load clears every field and resets the status to NEW. Any unsaved edits held
        ' before the call are lost, even when the requested key simply did not exist.
        ClearData()
        ' ErrorToString with no argument adds the text of the current runtime error, if there is
        ' one, after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a record but leaves it in NEW state, so the next SaveToDB inserts instead of updating.
    ''' Example: CopyFromDB("A"), then UnIndex = "B", then SaveToDB inserts row B with all of A's
    ''' other values. The UnIndex setter does not move NEW to UPDATED, so the insert path survives
    ''' the key change.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' The fallback here is the UnIndex value, as in LoadFromDB.
        If strKey = "" Then strKey = strUnIndex    'If Key is empty
        ' Both the argument and UnIndex are empty, so there is no key to load. The method returns
        ' False without changing the data, the status or the message.
        If strKey = "" Then
            Return False
        End If

        'If the key is the same and the object is already loaded. Do not reload
        If strKey = strUnIndex And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED Then
            ' The shortcut applies only in LOADED state with a matching key. The values already in
            ' memory equal the stored row, so only the status flips and no query runs.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW
            Return True
        Else
            ' Any other case rereads from the database. An UPDATED object with the same key
            ' therefore loses its unsaved edits. A failed load leaves the object cleared by
            ' LoadFromDB.
            If LoadFromDB(strKey) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW
                Return True
            Else
                'Record not exist in database
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses INSERT, UPDATE or nothing from lObjStatus. A successful write sets the status to
    ''' LOADED, so a second call with no changes in between returns True without touching the
    ''' database.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String

        Dim bResult As Boolean

        If G_objService.DB_IsConnect() = True Then
            ' NEW inserts every field. UPDATED rewrites every non-key column of the row named by
            ' UnIndex. LOADED has nothing to write. Any other status is refused.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW  'Insert Record into DB
                    strSQL = GetInsertSQL()
                    ' On success the object counts as matching the stored row. A later setter
                    ' change moves it to UPDATED, so the next save becomes an UPDATE rather than a
                    ' second INSERT.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_UPDATED 'Update record
                    strSQL = GetUpdateSQL()
                    ' The UPDATE matches by the current UnIndex. If UnIndex was changed after
                    ' loading, a different row is rewritten, or none is.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED 'The record is already saved.
                    ' Returns before the shared exit, so neither a query nor the error message is
                    ' touched when nothing changed.
                    Return True

                Case Else   'Other status (Deleted), Cannot save it
                    ' Covers DELETED, which only the ObjStatus setter can produce in this class,
                    ' and any other value of the enumeration.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bResult
L1:
        ' Unlike LoadFromDB, a failed save keeps the fields and the status, so the caller can
        ' retry after fixing the cause.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by UNIndex. When strKey is omitted, the current UnIndex is used as that key. An empty key
    ''' sets the message (replacing, not appending) and returns False.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which appends its text and returns False while leaving
        ' the fields and the status as they were.
        On Error GoTo L1

        If strKey = "" Then strKey = strUnIndex
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bResult As Boolean = False

        If G_objService.DB_IsConnect() = True Then
            ' The row is chosen by strKey, which may name a different record from the one this
            ' object holds. The key goes through SB_FormatSQLString before being placed between
            ' single quotes.
            Dim strSQL As String = "Delete TsIMDG Where UNIndex= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' After the row is gone the object can only be inserted again, so it drops back to
                ' NEW. ClearData below sets the same state.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Runs only after a successful delete. It empties this object even when strKey named some
        ' other record, so the caller must reload if it still needs the held values.
        ClearData()

        Return bResult

L1:
        ' The shared failure exit. It skips ClearData, so a failed delete leaves the object's data
        ' and status unchanged.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills every field from the first row whose UNIndex equals strKey and returns whether such a
    ''' row was found. An empty result closes the recordset and returns False without adding to the
    ''' error message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        ' The key is passed through SB_FormatSQLString and quoted. The whole row is fetched with
        ' Select *, so each column read below must exist under that exact name.
        Dim objrs As Recordset = G_objService.DB_ExecSelectSQL("Select * From TsIMDG Where UNIndex = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If objrs.EOF Then
            objrs.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' The result is set to True before the fields are copied, so the normal Exit Function
        ' returns True. Any error during the copy goes to L0, which returns False instead.
        LoadDataFromDB = True

        strUnIndex = strKey
        ' Each column goes through SB_MyTrim before it is stored. If a read fails partway, earlier
        ' fields hold the new row and later ones still hold old values. LoadFromDB clears them all
        ' on the False result.
        strUnNo = G_objService.SB_MyTrim(objrs.Fields("UnNo").Value)
        strProperShpName = G_objService.SB_MyTrim(objrs.Fields("ProperShpName").Value)
        strPackingGrp = G_objService.SB_MyTrim(objrs.Fields("PackingGrp").Value)
        strclassOrDiv = G_objService.SB_MyTrim(objrs.Fields("classOrDiv").Value)
        strSubsidiaryRisk = G_objService.SB_MyTrim(objrs.Fields("SubsidiaryRisk").Value)
        strClearLvQrt = G_objService.SB_MyTrim(objrs.Fields("ClearLvQrt").Value)
        strSourcesOfHeat = G_objService.SB_MyTrim(objrs.Fields("SourcesOfHeat").Value)
        strFoodStuffs = G_objService.SB_MyTrim(objrs.Fields("FoodStuffs").Value)
        strExtendStowage = G_objService.SB_MyTrim(objrs.Fields("ExtendStowage").Value)
        strExtendClsOrDiv = G_objService.SB_MyTrim(objrs.Fields("ExtendClsOrDiv").Value)
        strExtendSegregate = G_objService.SB_MyTrim(objrs.Fields("ExtendSegregate").Value)
        strFlashPoint = G_objService.SB_MyTrim(objrs.Fields("FlashPoint").Value)
        strMarinePollute = G_objService.SB_MyTrim(objrs.Fields("MarinePollute").Value)
        strSpecialProvate = G_objService.SB_MyTrim(objrs.Fields("SpecialProvate").Value)
        strLimitedQuantity = G_objService.SB_MyTrim(objrs.Fields("LimitedQuantity").Value)
        strPackingInstruct = G_objService.SB_MyTrim(objrs.Fields("PackingInstruct").Value)
        strPackingProvide = G_objService.SB_MyTrim(objrs.Fields("PackingProvide").Value)
        strIbcInstruct = G_objService.SB_MyTrim(objrs.Fields("IbcInstruct").Value)
        strIbc_Provide = G_objService.SB_MyTrim(objrs.Fields("Ibc_Provide").Value)
        strTankInstructImo = G_objService.SB_MyTrim(objrs.Fields("TankInstructImo").Value)
        strTankInstructUn = G_objService.SB_MyTrim(objrs.Fields("TankInstructUn").Value)
        strTankInstructProvate = G_objService.SB_MyTrim(objrs.Fields("TankInstructProvate").Value)
        strEMS = G_objService.SB_MyTrim(objrs.Fields("EMS").Value)
        strMFAG = G_objService.SB_MyTrim(objrs.Fields("MFAG").Value)
        strStowageAndSegregate = G_objService.SB_MyTrim(objrs.Fields("StowageAndSegregate").Value)
        strStowageAndObservate = G_objService.SB_MyTrim(objrs.Fields("StowageAndObservate").Value)
        strRestrictionPport = G_objService.SB_MyTrim(objrs.Fields("RestrictionPport").Value)
        strRestrictionOperator = G_objService.SB_MyTrim(objrs.Fields("RestrictionOperator").Value)
        strRestrictionVessel = G_objService.SB_MyTrim(objrs.Fields("RestrictionVessel").Value)
        strOtherrulePsa = G_objService.SB_MyTrim(objrs.Fields("OtherrulePsa").Value)
        strOtherruleLpk = G_objService.SB_MyTrim(objrs.Fields("OtherruleLpk").Value)
        strOtherruleCfr49 = G_objService.SB_MyTrim(objrs.Fields("OtherruleCfr49").Value)
        strOtherruleSrilanka = G_objService.SB_MyTrim(objrs.Fields("OtherruleSrilanka").Value)
        strOtherruleRemark = G_objService.SB_MyTrim(objrs.Fields("OtherruleRemark").Value)
        strIMDGCode = G_objService.SB_MyTrim(objrs.Fields("IMDGCode").Value)
        ' The recordset is closed before the normal exit. The L0 path closes it only if it is
        ' still open.
        objrs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' objrs is Nothing when DB_ExecSelectSQL itself raised the error, so the check guards the
        ' Close call. The State test avoids closing a recordset that is already closed.
        If Not objrs Is Nothing AndAlso objrs.State <> ObjectStateEnum.adStateClosed Then objrs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every non-key column from the current fields, whether or not
    ''' each one changed. The key column appears only in the WHERE clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsIMDG Set "
        ' Every value is passed through SB_FormatSQLString and wrapped in single quotes, so all
        ' columns, FlashPoint included, are sent as string literals.
        strSQL = strSQL & "UnNo='" & G_objService.SB_FormatSQLString(strUnNo) & "',"
        strSQL = strSQL & "ProperShpName='" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSQL = strSQL & "PackingGrp='" & G_objService.SB_FormatSQLString(strPackingGrp) & "',"
        strSQL = strSQL & "classOrDiv='" & G_objService.SB_FormatSQLString(strclassOrDiv) & "',"
        strSQL = strSQL & "SubsidiaryRisk='" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL = strSQL & "ClearLvQrt='" & G_objService.SB_FormatSQLString(strClearLvQrt) & "',"
        strSQL = strSQL & "SourcesOfHeat='" & G_objService.SB_FormatSQLString(strSourcesOfHeat) & "',"
        strSQL = strSQL & "FoodStuffs='" & G_objService.SB_FormatSQLString(strFoodStuffs) & "',"
        strSQL = strSQL & "ExtendStowage='" & G_objService.SB_FormatSQLString(strExtendStowage) & "',"
        strSQL = strSQL & "ExtendClsOrDiv='" & G_objService.SB_FormatSQLString(strExtendClsOrDiv) & "',"
        strSQL = strSQL & "ExtendSegregate='" & G_objService.SB_FormatSQLString(strExtendSegregate) & "',"
        strSQL = strSQL & "FlashPoint='" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL = strSQL & "MarinePollute='" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSQL = strSQL & "SpecialProvate='" & G_objService.SB_FormatSQLString(strSpecialProvate) & "',"
        strSQL = strSQL & "LimitedQuantity='" & G_objService.SB_FormatSQLString(strLimitedQuantity) & "',"
        strSQL = strSQL & "PackingInstruct='" & G_objService.SB_FormatSQLString(strPackingInstruct) & "',"
        strSQL = strSQL & "PackingProvide='" & G_objService.SB_FormatSQLString(strPackingProvide) & "',"
        strSQL = strSQL & "IbcInstruct='" & G_objService.SB_FormatSQLString(strIbcInstruct) & "',"
        strSQL = strSQL & "Ibc_Provide='" & G_objService.SB_FormatSQLString(strIbc_Provide) & "',"
        strSQL = strSQL & "TankInstructImo='" & G_objService.SB_FormatSQLString(strTankInstructImo) & "',"
        strSQL = strSQL & "TankInstructUn='" & G_objService.SB_FormatSQLString(strTankInstructUn) & "',"
        strSQL = strSQL & "TankInstructProvate='" & G_objService.SB_FormatSQLString(strTankInstructProvate) & "',"
        strSQL = strSQL & "EMS='" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL = strSQL & "MFAG='" & G_objService.SB_FormatSQLString(strMFAG) & "',"
        strSQL = strSQL & "StowageAndSegregate='" & G_objService.SB_FormatSQLString(strStowageAndSegregate) & "',"
        strSQL = strSQL & "StowageAndObservate='" & G_objService.SB_FormatSQLString(strStowageAndObservate) & "',"
        strSQL = strSQL & "RestrictionPport='" & G_objService.SB_FormatSQLString(strRestrictionPport) & "',"
        strSQL = strSQL & "RestrictionOperator='" & G_objService.SB_FormatSQLString(strRestrictionOperator) & "',"
        strSQL = strSQL & "RestrictionVessel='" & G_objService.SB_FormatSQLString(strRestrictionVessel) & "',"
        strSQL = strSQL & "OtherrulePsa='" & G_objService.SB_FormatSQLString(strOtherrulePsa) & "',"
        strSQL = strSQL & "OtherruleLpk='" & G_objService.SB_FormatSQLString(strOtherruleLpk) & "',"
        strSQL = strSQL & "OtherruleCfr49='" & G_objService.SB_FormatSQLString(strOtherruleCfr49) & "',"
        strSQL = strSQL & "OtherruleSrilanka='" & G_objService.SB_FormatSQLString(strOtherruleSrilanka) & "',"
        strSQL = strSQL & "OtherruleRemark='" & G_objService.SB_FormatSQLString(strOtherruleRemark) & "',"
        ' The final assignment has no trailing comma. A new column must add a comma to this line
        ' and take over the comma-less position.
        strSQL = strSQL & "IMDGCode='" & G_objService.SB_FormatSQLString(strIMDGCode) & "'"

        ' The row is chosen by the current strUnIndex, not by the key last loaded.
        strSQL = strSQL & " Where UNIndex='" & G_objService.SB_FormatSQLString(strUnIndex) & "'"
        Return strSQL
    End Function
    ''' <summary>
    ''' Builds one INSERT of all 36 fields, key first. The column list and the value list are
    ''' matched by position, so a column added to one list must be added at the same place in the
    ''' other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsIMDG ("
        strSQL = strSQL & "UnIndex,"
        strSQL = strSQL & "UnNo,"
        strSQL = strSQL & "ProperShpName,"
        strSQL = strSQL & "PackingGrp,"
        strSQL = strSQL & "classOrDiv,"
        strSQL = strSQL & "SubsidiaryRisk,"
        strSQL = strSQL & "ClearLvQrt,"
        strSQL = strSQL & "SourcesOfHeat,"
        strSQL = strSQL & "FoodStuffs,"
        strSQL = strSQL & "ExtendStowage,"
        strSQL = strSQL & "ExtendClsOrDiv,"
        strSQL = strSQL & "ExtendSegregate,"
        strSQL = strSQL & "FlashPoint,"
        strSQL = strSQL & "MarinePollute,"
        strSQL = strSQL & "SpecialProvate,"
        strSQL = strSQL & "LimitedQuantity,"
        strSQL = strSQL & "PackingInstruct,"
        strSQL = strSQL & "PackingProvide,"
        strSQL = strSQL & "IbcInstruct,"
        strSQL = strSQL & "Ibc_Provide,"
        strSQL = strSQL & "TankInstructImo,"
        strSQL = strSQL & "TankInstructUn,"
        strSQL = strSQL & "TankInstructProvate,"
        strSQL = strSQL & "EMS,"
        strSQL = strSQL & "MFAG,"
        strSQL = strSQL & "StowageAndSegregate,"
        strSQL = strSQL & "StowageAndObservate,"
        strSQL = strSQL & "RestrictionPport,"
        strSQL = strSQL & "RestrictionOperator,"
        strSQL = strSQL & "RestrictionVessel,"
        strSQL = strSQL & "OtherrulePsa,"
        strSQL = strSQL & "OtherruleLpk,"
        strSQL = strSQL & "OtherruleCfr49,"
        strSQL = strSQL & "OtherruleSrilanka,"
        strSQL = strSQL & "OtherruleRemark,"
        ' The last column name has no comma, and the value list below closes the same way.
        strSQL = strSQL & "IMDGCode"
        strSQL = strSQL & ") Values("
        ' The values follow the column order above exactly, starting with the key.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnIndex) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackingGrp) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strclassOrDiv) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClearLvQrt) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSourcesOfHeat) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFoodStuffs) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExtendStowage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExtendClsOrDiv) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExtendSegregate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSpecialProvate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLimitedQuantity) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackingInstruct) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackingProvide) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIbcInstruct) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIbc_Provide) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTankInstructImo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTankInstructUn) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTankInstructProvate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMFAG) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStowageAndSegregate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStowageAndObservate) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRestrictionPport) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRestrictionOperator) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRestrictionVessel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherrulePsa) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherruleLpk) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherruleCfr49) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherruleSrilanka) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherruleRemark) & "',"
        ' The last value has no trailing comma, so the closing parenthesis follows it directly.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an empty NEW record. The error message is not touched, and no database
    ''' call is made. A SaveToDB right after this call takes the INSERT path.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW
        strUnIndex = ""
        strUnNo = ""
        strProperShpName = ""
        strPackingGrp = ""
        strclassOrDiv = ""
        strSubsidiaryRisk = ""
        strClearLvQrt = ""
        strSourcesOfHeat = ""
        strFoodStuffs = ""
        strExtendStowage = ""
        strExtendClsOrDiv = ""
        strExtendSegregate = ""
        strFlashPoint = ""
        strMarinePollute = ""
        strSpecialProvate = ""
        strLimitedQuantity = ""
        strPackingInstruct = ""
        strPackingProvide = ""
        strIbcInstruct = ""
        strIbc_Provide = ""
        strTankInstructImo = ""
        strTankInstructUn = ""
        strTankInstructProvate = ""
        strEMS = ""
        strMFAG = ""
        strStowageAndSegregate = ""
        strStowageAndObservate = ""
        strRestrictionPport = ""
        strRestrictionOperator = ""
        strRestrictionVessel = ""
        strOtherrulePsa = ""
        strOtherruleLpk = ""
        strOtherruleCfr49 = ""
        strOtherruleSrilanka = ""
        strOtherruleRemark = ""
        strIMDGCode = ""
    End Sub

    ''' <summary>
    ''' The constructor's reset, delegated entirely to ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every setter except UnIndex and ObjStatus after a real value change. Only LOADED
    ''' moves, to UPDATED. NEW stays NEW, so edits to an unsaved object still end in an INSERT.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_NEW
                'Still new Status
            Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_UPDATED
                'No need to change
            Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_UPDATED
            ' A DELETED object keeps that status after edits, so SaveToDB continues to refuse it.
            Case CalvoBex.SysConst.SysObjStatusConstants.sysOBJ_STATUS_DELETED

        End Select
    End Sub
End Class
