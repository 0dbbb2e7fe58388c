Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Imports CalvoBex.SysServer
Imports CalvoBex.PRG
''' <summary>
''' Holds one safety inspection record for a truck dispatch bill; every field is rebuilt on each
''' request, so a postback reloads what it needs.
''' </summary>
Public Class TMSCarVerifyRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The inspection object shared by Page_Load, ShowFrObj, SaveToObj, PrvCheck and the save
    ''' handler.
    ''' </summary>
    Dim oCarVerify As New Fennoza.AWTruckMain.TrkCarVerify
    Dim objTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    Dim lTrkCarBillID As Integer
    ''' <summary>
    ''' Greater than zero when an inspection row already exists for the bill, otherwise -1 or 0, so
    ''' callers test for &gt; 0.
    ''' </summary>
    Dim lCarBillCheckID As Integer
    ''' <summary>
    ''' Set to 1 only after a successful save; it is public so the page markup can read it.
    ''' </summary>
    Public lIsClose As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        oCarVerify.SetService(G_objService)
        ' Both business objects need the service before any LoadFromDB or SaveToDB call.
        objTrkCarBill.SetService(G_objService)

        lTrkCarBillID = G_objService.SB_MyVal(Request("TrkCarBillID"))
        ' Worked out on every request, postbacks included, because the save handler uses it to
        ' choose between updating and inserting.
        lCarBillCheckID = Get_CarBillCheckID(lTrkCarBillID)
        If Not IsPostBack Then '初始态
            If lCarBillCheckID > 0 Then
                If oCarVerify.LoadFromDB(lCarBillCheckID) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oCarVerify.ErrorMessage
                End If
            Else
                ' If the bill does not load, TrkCarBillID stays unset here; the save handler sets
                ' it again from lTrkCarBillID on insert.
                If objTrkCarBill.LoadFromDB(lTrkCarBillID) Then
                    oCarVerify.TrkCarBillID = objTrkCarBill.TrkCarBillID
                End If

                oCarVerify.MakingDate = Now()
                oCarVerify.MakingPersonNo = G_objService.LG_GetParaStr(101)
                'Show infor
                ShowFrObj()
            End If

        Else '浏览器回发
        End If
        ' Captions are set on every request, after the data branch, so they are present on
        ' postbacks too.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        'Set Priv
        PrvCheck()

    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If lCarBillCheckID > 0 Then
            ' Reloads the stored record so fields not on the form keep their saved values;
            ' SaveToObj then overwrites only the checklist, date, maker and note.
            If oCarVerify.LoadFromDB(lCarBillCheckID) Then
                SaveToObj()
                If oCarVerify.SaveToDB() Then
                    lIsClose = 1
                Else
                    m_strErrorMsg = "保存安检信息失败"
                End If
            Else
                m_strErrorMsg = "保存安检信息失败"
            End If
        Else
            ' Form values are copied before the bill ID check, but a missing ID returns without
            ' saving and lIsClose stays 0.
            SaveToObj()
            If lTrkCarBillID <= 0 Then
                m_strErrorMsg = "未获取到车辆信息,保存安检信息失败"
                Return
            End If
            oCarVerify.TrkCarBillID = lTrkCarBillID
            ' VeriSiteNo is filled only when a new inspection is inserted; updates keep the stored
            ' value.
            oCarVerify.VeriSiteNo = G_objService.LG_GetParaStr(112)
            If oCarVerify.SaveToDB() Then
                lIsClose = 1
            Else
                m_strErrorMsg = "保存安检信息失败"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of SaveToObj; a new checklist control must be added to both so it is shown and saved.
    ''' </summary>
    Private Sub ShowFrObj()
        ctCkDriverFlag.Value = oCarVerify.VeriDriverFlag
        ctCkPaperFlag.Value = oCarVerify.VeriPaperFlag
        ctCkSafeBeltFlag.Value = oCarVerify.VeriSafeBeltFlag
        ctCkTrunFlag.Value = oCarVerify.VeriTrunFlag
        ctCkBreakFlag.Value = oCarVerify.VeriBreakFlag
        ctCkTyreFlag.Value = oCarVerify.VeriTyreFlag
        ctCkCarriageFlag.Value = oCarVerify.VeriCarriageFlag
        ctCkEngineFlag.Value = oCarVerify.VeriEngineFlag
        ctCkCircuitFlag.Value = oCarVerify.VeriCircuitFlag
        ctCkPartsFlag.Value = oCarVerify.VeriPartsFlag
        ctCkEquipFlag.Value = oCarVerify.VeriEquipFlag
        ctCkAirPathFlag.Value = oCarVerify.VeriAirPathFlag
        ctCkCareFlag.Value = oCarVerify.VeriCareFlag
        ctCkFireFlag.Value = oCarVerify.VeriFireFlag
        ctCkGPSFlag.Value = oCarVerify.VeriGPSFlag
        dtMakingDate.Value = oCarVerify.MakingDate
        mtMakingPerson.Value = oCarVerify.MakingPersonNo
        txtCkNote.Value = oCarVerify.VeriNote
    End Sub

    Private Sub SaveToObj()
        oCarVerify.VeriDriverFlag = ctCkDriverFlag.Value
        oCarVerify.VeriPaperFlag = ctCkPaperFlag.Value
        oCarVerify.VeriSafeBeltFlag = ctCkSafeBeltFlag.Value
        oCarVerify.VeriTrunFlag = ctCkTrunFlag.Value
        oCarVerify.VeriBreakFlag = ctCkBreakFlag.Value
        oCarVerify.VeriTyreFlag = ctCkTyreFlag.Value
        oCarVerify.VeriCarriageFlag = ctCkCarriageFlag.Value
        oCarVerify.VeriEngineFlag = ctCkEngineFlag.Value
        oCarVerify.VeriCircuitFlag = ctCkCircuitFlag.Value
        oCarVerify.VeriPartsFlag = ctCkPartsFlag.Value
        oCarVerify.VeriEquipFlag = ctCkEquipFlag.Value
        oCarVerify.VeriAirPathFlag = ctCkAirPathFlag.Value
        oCarVerify.VeriCareFlag = ctCkCareFlag.Value
        oCarVerify.VeriFireFlag = ctCkFireFlag.Value
        oCarVerify.VeriGPSFlag = ctCkGPSFlag.Value
        oCarVerify.MakingDate = dtMakingDate.Value
        oCarVerify.MakingPersonNo = mtMakingPerson.Value
        oCarVerify.VeriNote = txtCkNote.Value
    End Sub
    Private Sub PrvCheck()
        ' Runs after the object is loaded or defaulted, so the permission check sees the current
        ' record.
        PageChkPrvObject(0, oCarVerify)
        PageChkPrvForm(0)
    End Sub

    Private Function Get_CarBillCheckID(ByVal lTrkCarBillID As Integer) As Integer
        If lTrkCarBillID <= 0 Then
            Return -1
        End If
        ' The ID cached in ViewState spares the query on postbacks, and it is stored only when a
        ' row was found, so a bill with no inspection is queried each time.
        If G_objService.SB_MyVal(ViewState("CarBillCheckID")) > 0 Then
            Return G_objService.SB_MyVal(ViewState("CarBillCheckID"))
        End If

        Dim sSql As String
        Dim rs As ADODB.Recordset
        sSql = "Select CarBillCheckID From TrkCarBillCheck Where CarBillID = " & lTrkCarBillID
        rs = G_objService.DB_ExecSelectSQL(sSql, False)
        Try
            ' Only the first matching row is used if the bill has several inspections.
            If Not rs.EOF Then
                ViewState.Add("CarBillCheckID", G_objService.SB_MyVal(rs.Fields("CarBillCheckID").Value))
                Return G_objService.SB_MyVal(rs.Fields("CarBillCheckID").Value)
            Else
                Return -1
            End If
        Catch ex As Exception
            ' After logging, the exception is passed on so a failed lookup is not taken as no
            ' record.
            G_objService.Sys_WriteDebug("记录安检结果获取记录ID异常", ex.Message)
            Throw
        Finally
            ' The Finally block closes the recordset even when the Try block returns.
            If rs IsNot Nothing Then rs.Close()
        End Try
    End Function
End Class
