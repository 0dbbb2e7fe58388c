Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports SelveLio
Imports LanleTec
Imports CalvoBex
Imports AWSysMonthGrp
Imports AWSysPrevlige
Imports AWTruckBase

Imports WelraVio

Imports dotnetCHARTING

Imports Newtonsoft.Json

Partial Public Class TMSCarBillRecNew
    Inherits SysPageBase
    ''' <summary>
    ''' The bill this page edits; every request gets a fresh instance, so the save handler must
    ''' reload it from the database before copying the form values in.
    ''' </summary>
    Dim oTrkCarBill As New TrkCarBill

    ''' <summary>
    ''' Page_Load is attached in the constructor rather than by a Handles clause, so it runs on
    ''' every request to the page.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oTrkCarBill to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oTrkCarBill.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oTrkCarBill.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick

        ' Nothing is saved when m_lKeyID is zero or negative, or when LoadFromDB returns False;
        ' only the latter case sets m_strErrorMsg.
        If m_lKeyID > 0 Then
            ' Loading first means any stored properties that SaveToObj does not assign keep their
            ' database values through the save.
            If oTrkCarBill.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oTrkCarBill.SaveToDB() = True Then
                    ' After a successful save, ViewState records the object status as dirty.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SysObjStatusDirty
                Else
                    ' The status and the text are joined without a space: if ObjStatus converts to
                    ' 2, the message begins "objStatus=2Save Data Error!" and then the bill's own
                    ' error text.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oTrkCarBill.ObjStatus)) & "Save Data Error!" & oTrkCarBill.ErrorMessage

                End If

            Else
                m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
            End If
        End If

    End Sub


    ''' <summary>
    ''' Copies each bill property into its matching control; the numeric properties are converted
    ''' with CDbl for the number controls.
    ''' </summary>
    Private Sub ShowFrObj()
        txtCarBillCode.Value = oTrkCarBill.CarBillCode
        txtCarCode.Value = oTrkCarBill.CarCode
        ctCarBillStatus.Value = oTrkCarBill.CarBillStatus
        mtTruckCarrierNo.Value = oTrkCarBill.TruckCarrierNo
        txtDriverName1.Value = oTrkCarBill.DriverName1
        txtDriverName2.Value = oTrkCarBill.DriverName2
        txtLoadAddress.Value = oTrkCarBill.LoadAddress
        txtDestAddress.Value = oTrkCarBill.DestAddress
        dtCarPreDepartDate.Value = oTrkCarBill.CarPreDepartDate
        dtCarActDepartDate.Value = oTrkCarBill.CarActDepartDate
        txtDriverMobile.Value = oTrkCarBill.DriverMobile
        mtDepartmentNo.Value = oTrkCarBill.DepartmentNo
        nmDistanceStd.Value = CDbl(oTrkCarBill.DistanceStd)
        nmDistanceReal.Value = CDbl(oTrkCarBill.DistanceReal)
        nmMeterStart.Value = CDbl(oTrkCarBill.MeterStart)
        nmMeterEnd.Value = CDbl(oTrkCarBill.MeterEnd)
        mtMakingPersonNo.Value = oTrkCarBill.MakingPersonNo
        dtMakingDate.Value = oTrkCarBill.MakingDate
        nmOilStd.Value = CDbl(oTrkCarBill.OilStd)
        nmOilReal.Value = CDbl(oTrkCarBill.OilReal)
        txtCarBillNote.Value = oTrkCarBill.CarBillNote
    End Sub
    ''' <summary>
    ''' Mirror of ShowFrObj: the number controls' values go back through CDec, and it expects
    ''' oTrkCarBill to be loaded already.
    ''' </summary>
    Private Sub SaveToObj()
        oTrkCarBill.CarBillCode = txtCarBillCode.Value
        oTrkCarBill.CarCode = txtCarCode.Value
        oTrkCarBill.CarBillStatus = ctCarBillStatus.Value
        oTrkCarBill.TruckCarrierNo = mtTruckCarrierNo.Value
        oTrkCarBill.DriverName1 = txtDriverName1.Value
        oTrkCarBill.DriverName2 = txtDriverName2.Value
        oTrkCarBill.LoadAddress = txtLoadAddress.Value
        oTrkCarBill.DestAddress = txtDestAddress.Value
        oTrkCarBill.CarPreDepartDate = dtCarPreDepartDate.Value
        oTrkCarBill.CarActDepartDate = dtCarActDepartDate.Value
        oTrkCarBill.DriverMobile = txtDriverMobile.Value
        oTrkCarBill.DepartmentNo = mtDepartmentNo.Value
        oTrkCarBill.DistanceStd = CDec(nmDistanceStd.Value)
        oTrkCarBill.DistanceReal = CDec(nmDistanceReal.Value)
        oTrkCarBill.MeterStart = CDec(nmMeterStart.Value)
        oTrkCarBill.MeterEnd = CDec(nmMeterEnd.Value)
        oTrkCarBill.MakingPersonNo = mtMakingPersonNo.Value
        oTrkCarBill.MakingDate = dtMakingDate.Value
        oTrkCarBill.OilStd = CDec(nmOilStd.Value)
        oTrkCarBill.OilReal = CDec(nmOilReal.Value)
        oTrkCarBill.CarBillNote = txtCarBillNote.Value
    End Sub

    ''' <summary>
    ''' Checks the form's privileges using the list view's FormIndex.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvForm(Ctllistview1.FormIndex, Nothing, Ctllistview1)
    End Sub
End Class
