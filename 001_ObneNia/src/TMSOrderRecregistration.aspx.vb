Imports Fennoza.AWTruckMain
Imports WelraVio

Partial Public Class TMSOrderRecregistration
    Inherits SysPageBase

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oOBL to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOBL.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oOBL.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oOBL.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    ''' <summary>
    ''' oOBL holds the order bill this page edits: SaveToObj copies the form into its Obj_OrderBill,
    ''' ShowFrObj copies it back out, and SaveToDB writes it to the database.
    ''' </summary>
    Public oOBL As New Fennoza.AWTruckMain.TrkOrderBill
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' A positive m_lKeyID means an existing order, which is reloaded before the form values
        ' are applied; otherwise a new bill is built from the form with fixed type defaults and a
        ' generated code.
        If Me.m_lKeyID > 0 Then
            If oOBL.LoadFromDB(Me.m_lKeyID) Then
                SaveToObj()
                ' WebMBLFlag marks the paperwork as returned: only a 0 is switched to 1 and saved,
                ' so a second registration on the same order stops with the already-returned
                ' message and nothing is written.
                If oOBL.Obj_OrderBill.WebMBLFlag = 0 Then
                    oOBL.Obj_OrderBill.WebMBLFlag = 1
                    If oOBL.SaveToDB() Then
                        ' The status is kept in ViewState, and the script then alerts and closes
                        ' the popup window.
                        Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.enmSysObjStatusSaveDBSuccess
                        Response.Write("<script>alert('登记成功');window.close();</script>")
                    Else
                        Me.m_strErrorMsg = "objStatus=" & CType(oOBL.ObjStatus, String) & "Save Data Error!" & oOBL.ErrorMessage
                    End If
                Else
                    Me.m_strErrorMsg = "Save Data Error!已回单"
                End If
            Else
                Me.m_strErrorMsg = "Save Data But Load Error!" & oOBL.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' The form is copied first, and the following lines then set the type fields that the
            ' form does not carry.
            SaveToObj()
            oOBL.Obj_OrderBill.OBLInnerType = enmBLInnerType.其他费
            oOBL.Obj_OrderBill.WholePartType = WholeOrPartOrderFlag.WholeOrder
            oOBL.Obj_OrderBill.AirSeaType = enmAirSeaType.无
            oOBL.Obj_OrderBill.OrderBillCode = G_objService.FL_GenerateFlowNo(StdSheetNo.enmsOrderBill, "")

            If oOBL.Obj_OrderBill.WebMBLFlag = 0 Then
                oOBL.Obj_OrderBill.WebMBLFlag = 1
                If oOBL.SaveToDB() Then
                    ' The newly assigned OrderBillID becomes the page key once the insert
                    ' succeeds.
                    PageAfterSaveInit(CStr(oOBL.Obj_OrderBill.OrderBillID), "", 0)
                    Response.Write("<script>alert('登记成功');window.close();</script>")
                Else
                    Me.m_strErrorMsg = "Save Data Error!" & oOBL.ErrorMessage
                End If
            Else
                Me.m_strErrorMsg = "Save Data Error!已回单"
            End If
        End If
    End Sub

    Private Sub ShowFrObj()

        Me.txtOrderAgentNo.Value = Me.oOBL.Obj_OrderBill.OrderAgentNo
        ' The clerk and date are always refilled from parameter 101 and the current time when the
        ' form is shown, rather than taken from the stored bill.
        Me.mtWebMBLPersonNo.Value = G_objService.LG_GetParaStr(101)
        Me.dtWebMBLDate.Value = Now
        Me.txtTrcMBadNote.Value = Me.oOBL.Obj_OrderBill.TrcMBadNote
    End Sub
    ''' <summary>
    ''' Only the in-memory bill changes here; the caller must call SaveToDB to persist it.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oOBL.Obj_OrderBill.OrderAgentNo = Me.txtOrderAgentNo.Value
        Me.oOBL.Obj_OrderBill.WebMBLPersonNo = Me.mtWebMBLPersonNo.Value
        Me.oOBL.Obj_OrderBill.WebMBLDate = Me.dtWebMBLDate.Value
        Me.oOBL.Obj_OrderBill.TrcMBadNote = Me.txtTrcMBadNote.Value
    End Sub
End Class
