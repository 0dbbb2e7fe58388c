Imports CalvoBex
Imports BelneTo
Imports System.Data.SqlClient
Imports AWSysCommFunc.G_objService
''' <summary>
''' Holds one AWSvcMain.MTVehicle object per page instance; ShowFrObj copies it into the controls,
''' SaveToObj copies the controls back into it, DoSave loads and saves it, and PrvCheck passes it to
''' the object-level rights check.
''' </summary>
Public Class MTVehicle
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Web Forms builds a new page instance for each request, so this object starts fresh on every
    ''' postback, and only ViewState and the posted control values carry data between requests.
    ''' </summary>
    Public oMT As New AWSvcMain.MTVehicle
    Public lMaintainType As SysConst.MaintainTypeConstants
    Public lSubLevel As Integer
    Public strVehicleNo As String
    Public lMainKey As String
    Public lOrderType As Integer

    Public Sub New()
        MyBase.New()
        ' Page_Load is attached here instead of through a Handles clause, so it runs whenever the
        ' page's Load event fires.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oMT.SetService(G_objService)
        lMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        lMaintainType = CType(CInt(G_objService.SB_MyVal(Request("MTType"))), SysConst.MaintainTypeConstants)
        If Not IsPostBack Then
            If lMainKey.Length > 0 Then
                If oMT.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oMT.ErrorMessage
            Else
                oMT.ValidFlag = 1
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' The save button posts back to the server, and all the work is done in DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' The MainKey request value picks the path: a non-empty key updates that existing record, and
    ''' an empty key inserts a new one. Failures write to m_strErrorMsg and leave ViewState
    ''' unchanged.
    ''' </summary>
    Private Function DoSave() As Boolean
        ' Request.Item looks through the query string, form fields, cookies and server variables
        ' for MainKey, and the value is passed through SB_MyTrim before the length test.
        Dim strKey As String = G_objService.SB_MyTrim(Request.Item("MainKey"))
        If strKey.Length > 0 Then
            ' The stored record is loaded before the form values are copied over it and saved. If
            ' the load fails, nothing is saved and the message includes the key.
            If oMT.LoadFromDB(strKey) Then
                SaveToObj()
                If oMT.SaveToDB() Then
                    ' Both paths mark the object status as new-and-saved in ViewState after a
                    ' successful save, so later postbacks can read it.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.STA_PROP_NEW_AND_SAVE
                Else
                    m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
                End If
            Else
                ' The key is appended to the load-error message so the record that failed to load
                ' can be identified.
                m_strErrorMsg = "Save Data But Load Error!" & oMT.ErrorMessage & "Key=" & Convert.ToString(strKey)

            End If
        Else
            SaveToObj()
            If oMT.SaveToDB() Then
                ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.STA_PROP_NEW_AND_SAVE
                ' Only a new record stores its VehicleNo in ViewState as VS_IDKey, because before
                ' this save the page had no key for it.
                ViewState("VS_IDKey") = oMT.VehicleNo
                ' PageAfterSaveInit is passed the new vehicle number, an empty string and 0.
                PageAfterSaveInit(oMT.VehicleNo, "", 0)
                ' Locking the vehicle number after the first save stops the key of a record that
                ' now exists from being edited.
                txtVehicleNo.Locked = True
            Else
                m_strErrorMsg = "Save Data Error!" & oMT.ErrorMessage
            End If

        End If
    End Function
    ''' <summary>
    ''' Copies every property of oMT into its matching control. It is the mirror of SaveToObj, so a
    ''' field added to one should be added to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        txtVehicleNo.Value = oMT.VehicleNo
        ctValidFlag.Value = oMT.ValidFlag
        txtVehicleNameC.Value = oMT.VehicleNameC
        txtVehicleNameE.Value = oMT.VehicleNameE
        txtRemberCode.Value = oMT.RemberCode
        txtNote.Value = oMT.Note
        mtDeptartmentNo.Value = oMT.DepartmentNo
        txtLicenseCode.Value = oMT.LicenseCode
        dtBuyDate.Value = oMT.BuyDate
        ctStatusVehicle.Value = oMT.StatusVehicle
        txtModelName.Value = oMT.ModelName
        txtMakeCompany.Value = oMT.MakeCompany
        txtVehicleBarCode.Value = oMT.VehicleBarCode
        ctVehicleSubType.Value = oMT.VehicleSubType
        txtVehicleBrand.Value = oMT.VehicleBrand
        txtVehicleCode.Value = oMT.VehicleCode
        txtEngineType.Value = oMT.EngineType
        nmEnginerPower.Value = oMT.EnginePower
        ctRedirectorType.Value = oMT.RedirectorType
        nmTractionWt.Value = oMT.TractionWt
        txtQualification.Value = oMT.Qualification
        nmWheelBase.Value = oMT.WheelBase
        nmAxlesCount.Value = oMT.AxlesCount
        nmTurnRdius.Value = oMT.TurnRadius
        nmFrontGauge.Value = oMT.FrontGauge
        nmLiftHeight.Value = oMT.LiftHeight
        nmRearTrck.Value = oMT.RearTrck
        nmLiftWeight.Value = oMT.LiftWeight
        nmVehiWidth.Value = oMT.VehiWidth
        nmVehiHeight.Value = oMT.VehiHeight
        mtUseSectionNo.Value = oMT.UseSectionNo
        dtProductDate.Value = oMT.ProductDate
        dtIssueDate.Value = oMT.IssueDate
        dtExaminedDate.Value = oMT.ExaminedDate
        dtExaminedNextDate.Value = oMT.ExaminedNextDate
        ctVehicleType.Value = oMT.VehicleType
        txtUnderCode.Value = oMT.UnderCode
        txtEngineCode.Value = oMT.EngineCode
        txtDriveName.Value = oMT.DriveName
        ctFuelType.Value = oMT.FuelType
        txtRedirectorPos.Value = oMT.RedirectorPos
        nmTotalPrice.Value = oMT.TotalPrice
        ctColorType.Value = oMT.ColorType
        nmTotalKgs.Value = oMT.TotalKgs
        nmMaxLoadWt.Value = oMT.MaxLoadWt
        nmEmptyWt.Value = oMT.EmptyWt
        nmVehiLength.Value = oMT.VehiLength
        nmFrontTyreCount.Value = oMT.FrontTyreCount
        txtFrontTyreSpec.Value = oMT.FrontTyreSpec
        nmMiddleTyreCount.Value = oMT.MiddleTyreCount
        txtMiddleTyreSpec.Value = oMT.MiddleTyreSpec
        nmBackTyreCount.Value = oMT.BackTyreCount
        txtBackTyreSpec.Value = oMT.BackTyreSpec
        nmOilPerKM.Value = oMT.OilPerKM
        dtSecMTDate.Value = oMT.SecMTDate
        dtSecMTOverDate.Value = oMT.SecMTOverDate
        txtInSureCorpNo.Value = oMT.InSureCorpNo
        ctInSureCode.Value = oMT.InSureCode
        dtInSureDate.Value = oMT.InSureDate

    End Sub
    ''' <summary>
    ''' Copies the control values into oMT. DoSave calls it after LoadFromDB and before SaveToDB, so
    ''' these values replace whatever the load put in the object.
    ''' </summary>
    Private Sub SaveToObj()
        oMT.VehicleNo = txtVehicleNo.Value
        oMT.ValidFlag = ctValidFlag.Value
        oMT.VehicleNameC = txtVehicleNameC.Value
        oMT.VehicleNameE = txtVehicleNameE.Value
        oMT.RemberCode = txtRemberCode.Value
        oMT.Note = txtNote.Value
        oMT.DepartmentNo = mtDeptartmentNo.Value

        oMT.LicenseCode = txtLicenseCode.Value
        oMT.BuyDate = dtBuyDate.Value
        oMT.StatusVehicle = ctStatusVehicle.Value
        oMT.ModelName = txtModelName.Value
        oMT.MakeCompany = txtMakeCompany.Value
        oMT.VehicleType = ctVehicleType.Value
        oMT.UnderCode = txtUnderCode.Value
        oMT.EngineCode = txtEngineCode.Value
        oMT.DriveName = txtDriveName.Value
        oMT.FuelType = ctFuelType.Value
        oMT.RedirectorPos = txtRedirectorPos.Value

        oMT.TotalPrice = nmTotalPrice.Value
        oMT.ColorType = ctColorType.Value
        oMT.TotalKgs = nmTotalKgs.Value
        oMT.MaxLoadWt = nmMaxLoadWt.Value
        oMT.EmptyWt = nmEmptyWt.Value
        oMT.VehiLength = nmVehiLength.Value
        oMT.FrontTyreCount = nmFrontTyreCount.Value
        oMT.FrontTyreSpec = txtFrontTyreSpec.Value
        oMT.MiddleTyreCount = nmMiddleTyreCount.Value
        oMT.MiddleTyreSpec = txtMiddleTyreSpec.Value
        oMT.BackTyreCount = nmBackTyreCount.Value
        oMT.BackTyreSpec = txtBackTyreSpec.Value
        oMT.OilPerKM = nmOilPerKM.Value
        oMT.SecMTDate = dtSecMTDate.Value
        oMT.SecMTOverDate = dtSecMTOverDate.Value
        oMT.InSureCorpNo = txtInSureCorpNo.Value
        oMT.InSureCode = ctInSureCode.Value
        oMT.InSureDate = dtInSureDate.Value

        oMT.VehicleBarCode = txtVehicleBarCode.Value
        oMT.VehicleSubType = ctVehicleSubType.Value
        oMT.VehicleBrand = txtVehicleBrand.Value
        oMT.VehicleCode = txtVehicleCode.Value
        oMT.EngineType = txtEngineType.Value
        oMT.EnginePower = nmEnginerPower.Value
        oMT.RedirectorType = ctRedirectorType.Value
        oMT.TractionWt = nmTractionWt.Value
        oMT.Qualification = txtQualification.Value
        oMT.WheelBase = nmWheelBase.Value
        oMT.AxlesCount = nmAxlesCount.Value
        oMT.TurnRadius = nmTurnRdius.Value
        oMT.FrontGauge = nmFrontGauge.Value
        oMT.LiftHeight = nmLiftHeight.Value
        oMT.RearTrck = nmRearTrck.Value
        oMT.LiftWeight = nmLiftWeight.Value
        oMT.VehiWidth = nmVehiWidth.Value
        oMT.VehiHeight = nmVehiHeight.Value
        oMT.UseSectionNo = mtUseSectionNo.Value
        oMT.ProductDate = dtProductDate.Value
        oMT.IssueDate = dtIssueDate.Value
        oMT.ExaminedDate = dtExaminedDate.Value
        oMT.ExaminedNextDate = dtExaminedNextDate.Value
    End Sub
    ''' <summary>
    ''' Checks rights twice with the same value, 1604: first against the oMT object, then for the
    ''' whole form, so the two calls must change together.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(1604, oMT)
        PageChkPrvForm(1604)
    End Sub

End Class
