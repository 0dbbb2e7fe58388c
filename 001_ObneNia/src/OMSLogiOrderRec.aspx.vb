Imports ADODB
''' <summary>
''' Page class for one shipment booking record. The record lives in oSvcReport; SaveToObj copies the
''' form controls into it before every save, and ShowFrObj fills the controls from it.
''' </summary>
Public Class OMSLogiOrderRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Business object for the booking being edited. Every save path fills it from the form and
    ''' then writes it with SaveToDB.
    ''' </summary>
    Public oSvcReport As AWSvcMain.SvcReport
    Public lLock As Integer
    Public PLTCustomerNos As String
    Private Property BtnSave1 As Object
    ''' <summary>
    ''' Web Forms builds a new page instance for each request, so this runs on every request and
    ''' oSvcReport starts empty each time. The Load event is wired to Page_Load here by hand.
    ''' </summary>
    Public Sub New()
        oSvcReport = New AWSvcMain.SvcReport
        lLock = 0
        PLTCustomerNos = ""
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oSvcReport to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oSvcReport.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oSvcReport.LoadFromDB(m_lKeyID) Then
                    Me.ViewState("TimeStamp") = oSvcReport.TimeType
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSvcReport.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub
 
    ''' <summary>
    ''' Updates an existing record when m_lKeyID is positive and inserts a new one otherwise. Both
    ''' successful paths write a script that alerts and then navigates to this page's path with
    ''' MainKey set to the saved ReportID, so the browser reloads the stored record.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim b As Boolean
        If m_lKeyID > 0 Then
            ' Loading first gives oSvcReport the stored row, including its TimeType, before the
            ' form values are laid over it.
            b = oSvcReport.LoadFromDB(m_lKeyID)
            If b Then
                SaveToObj()
                ' SaveToObj never assigns TimeType, so this compares the value kept in view state
                ' with the one just read from the database. Any difference means the record
                ' changed after the page got its value, and the method stops without writing.
                If Me.ViewState("TimeStamp") <> oSvcReport.TimeType Then
                    Me.Response.Write("<script>alert('此提单已被修改，请刷新后在再修改');</script>")
                    Exit Sub
                End If
                b = oSvcReport.SaveToDB()
                If b Then
                    ' Sets the view-state object status after a successful update; the redirect in
                    ' the written script then reloads the page.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.stAdd
                    Me.Response.Write("<script>alert('Save Successfully!');window.location.href='" + System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path).ToString()) + "?MainKey=" + CType(oSvcReport.ReportID, String) + "';</script>")

                Else
                    ' Errors go to m_strErrorMsg rather than an alert. The object status is added
                    ' to this message, unlike the insert path's message, so update failures can be
                    ' told apart.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSvcReport.ObjStatus) & "Save Data Error!" & oSvcReport.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSvcReport.ErrorMessage & "Key=" & m_lKeyID
            End If
            ' Keeps the update path, whether it succeeded or not, from falling through to the
            ' insert code below.
            Exit Sub
        End If
        ' Here m_lKeyID is zero or negative, so the form values go into the freshly constructed
        ' object with no load and no concurrency check.
        SaveToObj()
        '无效数据！
        oSvcReport.ImExType = 0
        b = oSvcReport.SaveToDB()
        If b Then
            Me.Response.Write("<script>alert('Save Successfully!');window.location.href='" + System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.Path).ToString()) + "?MainKey=" + CType(oSvcReport.ReportID, String) + "';</script>")
        Else
            m_strErrorMsg = "Save Data Error!" & oSvcReport.ErrorMessage
        End If
    End Sub

    ''' <summary>
    ''' Copies each business field of oSvcReport into its control. It is the counterpart of
    ''' SaveToObj, so a field added to one needs adding to the other.
    ''' </summary>
    Private Sub ShowFrObj()
        txtWWLNO.Value = oSvcReport.WWLNO
        txtPONO.Value = oSvcReport.PONO
        txtShipmentNO.Value = oSvcReport.ShipmentNO
        ctShipmentModelType.Value = oSvcReport.ShipmentModelType
        ctBLType.Value = oSvcReport.BLType
        ctIncotermType.Value = oSvcReport.IncotermType
        dtCOONO.Value = oSvcReport.COONO
        mtCarrier.Value = oSvcReport.Carrier
        ctRGType.Value = oSvcReport.RGType
        mtPOL.Value = oSvcReport.POL
        mtPOD.Value = oSvcReport.POD
        dtRETD.Value = oSvcReport.RETD
        dtRETA.Value = oSvcReport.RETA
        ctComodityType.Value = oSvcReport.ComodityType
        txtDGClassfication.Value = oSvcReport.DGClassfication
        txtUNCode.Value = oSvcReport.UNCode
        txtContainerType.Value = oSvcReport.ContainerType
        txtTempConNote.Value = oSvcReport.TempConNote
        nmGW.Value = oSvcReport.GW
        nmNW.Value = oSvcReport.NW
        nmVolume.Value = oSvcReport.Volume
        dtCargoReadyDate.Value = oSvcReport.CargoReadyDate
        dtReceiveBKGDate.Value = oSvcReport.ReceiveBKGDate
        ctImExType.Value = oSvcReport.ImExType
        ctComodityType.Value = oSvcReport.ComodityType
        mtPLTCustomerNo.Value = oSvcReport.PLTCustomerNo
        mtPLTForwarderNo.Value = oSvcReport.PLTForwarderNo
        mtPLTCustomNo.Value = oSvcReport.PLTCustomNo
        mtPLTTruckNo.Value = oSvcReport.PLTTruckNo
        mtPLTWareHouseNo.Value = oSvcReport.PLTWareHouseNo
        ctAirSeaType.Value = oSvcReport.AirSeaType
        txtZCReMark.Value = oSvcReport.ZCReMark
        txtCarrierNumber.Value = oSvcReport.CarrierNumber
        txtShprNo.Value = oSvcReport.ShprNo
        txtConsiGneeNo.Value = oSvcReport.ConsiGneeNo
        dtInPutData.Value = oSvcReport.InputDate
        txtPOLName.Value = oSvcReport.POLName
        txtPODName.Value = oSvcReport.PODName
        ctCusSpType.Value = oSvcReport.CusSpType
        dtRecBillDate.Value = oSvcReport.RecBillDate
        txtFATName.Value = oSvcReport.FATName
        txtFATDutyCode.Value = oSvcReport.FATDutyCode
        txtOriCountryName.Value = oSvcReport.OriCountryName
        txtOutCountryName.Value = oSvcReport.OutCountryName
        mtSalesNo.Value = oSvcReport.SalesNo
        mtMakingPersonNo.Value = oSvcReport.MakingPersonNo
        mtOPNo.Value = oSvcReport.OPNo
        chkShipmentType.Value = oSvcReport.ShipmentType
        MTCarrierNO.Value = oSvcReport.CarrierNO
        mtCarrier.Value = oSvcReport.Carrier
    End Sub


    ''' <summary>
    ''' Copies the controls back into oSvcReport field by field. ReportID, TimeType and ObjStatus
    ''' are not touched, so they keep their current values. WWLNO is shown by ShowFrObj but never
    ''' read back here.
    ''' </summary>
    Private Sub SaveToObj()
        oSvcReport.PLTCustomerNo = mtPLTCustomerNo.Value
        oSvcReport.PLTForwarderNo = mtPLTForwarderNo.Value
        oSvcReport.PLTCustomNo = mtPLTCustomNo.Value
        oSvcReport.PLTTruckNo = mtPLTTruckNo.Value
        oSvcReport.PLTWareHouseNo = mtPLTWareHouseNo.Value
        oSvcReport.AirSeaType = ctAirSeaType.Value
        oSvcReport.ShipmentModelType = ctShipmentModelType.Value
        oSvcReport.PONO = txtPONO.Value
        oSvcReport.ShipmentNO = txtShipmentNO.Value
        oSvcReport.BLType = ctBLType.Value
        oSvcReport.IncotermType = ctIncotermType.Value
        oSvcReport.COONO = dtCOONO.Value
        oSvcReport.Carrier = mtCarrier.Value
        oSvcReport.RGType = ctRGType.Value
        oSvcReport.POL = mtPOL.Value
        oSvcReport.POD = mtPOD.Value
        oSvcReport.RETD = dtRETD.Value
        oSvcReport.RETA = dtRETA.Value
        oSvcReport.ComodityType = ctComodityType.Value
        oSvcReport.DGClassfication = txtDGClassfication.Value
        oSvcReport.UNCode = txtUNCode.Value
        oSvcReport.ContainerType = txtContainerType.Value
        oSvcReport.GW = nmGW.Value
        oSvcReport.NW = nmNW.Value
        oSvcReport.Volume = nmVolume.Value
        oSvcReport.CargoReadyDate = dtCargoReadyDate.Value
        oSvcReport.ReceiveBKGDate = dtReceiveBKGDate.Value
        oSvcReport.InputDate = dtInPutData.Value
        oSvcReport.ZCReMark = txtZCReMark.Value
        oSvcReport.CarrierNumber = txtCarrierNumber.Value
        oSvcReport.ShprNo = txtShprNo.Value
        oSvcReport.ConsiGneeNo = txtConsiGneeNo.Value
        oSvcReport.TempConNote = txtTempConNote.Value
        oSvcReport.POLName = txtPOLName.Value
        oSvcReport.PODName = txtPODName.Value
        oSvcReport.CusSpType = ctCusSpType.Value
        oSvcReport.RecBillDate = dtRecBillDate.Value
        oSvcReport.FATName = txtFATName.Value
        oSvcReport.FATDutyCode = txtFATDutyCode.Value
        oSvcReport.OriCountryName = txtOriCountryName.Value
        oSvcReport.OutCountryName = txtOutCountryName.Value
        oSvcReport.SalesNo = mtSalesNo.Value
        oSvcReport.MakingPersonNo = mtMakingPersonNo.Value
        oSvcReport.OPNo = mtOPNo.Value
        oSvcReport.ShipmentType = chkShipmentType.Value
        oSvcReport.CarrierNO = MTCarrierNO.Value
        oSvcReport.Carrier = mtCarrier.Value
    End Sub
    ''' <summary>
    ''' Locks the page for users whose first group row from the query starts with one fixed
    ''' three-character code.
    ''' </summary>
    Private Sub PrvCheck()
        Dim rs As Recordset
        Dim sBr As String
        ' Looks up the user groups for the employee number taken from login parameter 101. Single
        ' quotes are doubled so the value stays inside the quoted SQL literal. The *= join on
        ' department is a left outer join, so an employee with no matching department still yields
        ' rows.
        rs = G_objService.DB_ExecSelectSQL("SELECT mtusergroup.usergroupno FROM SYSSETUSERGROUP,MTEMPLOYEE,MTDEPARTMENT AS DEPMENT,mtusergroup WHERE mtusergroup.usergroupno=SYSSETUSERGROUP.usergroupno and MTEMPLOYEE.DEPARTMENTNO *= DEPMENT.DEPARTMENTNO AND SYSSETUSERGROUP.EMPLOYEENO=MTEMPLOYEE.EMPLOYEENO AND SYSSETUSERGROUP.EMPLOYEENO='" + Replace(G_objService.LG_GetParaStr(101), "'", "''") + "'", False)
        ' An employee with no group rows gets no lock and keeps the editable form.
        If Not rs.EOF Then
            ' Only the first row is read, and the query has no ORDER BY, so with several groups
            ' the one that decides depends on the order the database returns. Mid with start 1 and
            ' length 3 takes the first three characters; shorter values come back whole and cannot
            ' match.
            sBr = Mid(CType(rs.Fields.Item("usergroupno").Value, String), 1, 3)
            If sBr = "039" Then
                '将所有数据和按钮关闭
                PageLockForm()
                BtnSave1.Visible = False
            End If
        End If
    End Sub

End Class
