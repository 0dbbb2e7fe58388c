Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase

Public Class TMSCarBillReceipt
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' A new instance is built on every request, so the save handler reloads the record before
    ''' copying the form values onto it.
    ''' </summary>
    Private oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill

    ''' <summary>
    ''' Set by SubCarBillStatus when the status update succeeds.
    ''' </summary>
    Private m_bCarBillStatusOK As Boolean = False

    ''' <summary>
    ''' SetService must run before any LoadFromDB or SaveToDB call on oTrkCarBill.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '-----------------------------------------------------------------
        '设置访问数据库服务器信息
        oTrkCarBill.SetService(G_objService)
        '-----------------------------------------------------------------

        Dim iFrObjStatus As CalvoBex.SysConst.SysObjStatusConstants = 0
        ' The fields are filled only on the first request; on postback the controls keep the
        ' values the user posted.
        If Not IsPostBack Then
            ' With no key, ShowFrObj shows whatever an unloaded TrkCarBill returns.
            If m_lKeyID > 0 Then
                iFrObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Load
                ViewState("VS_ObjStatus") = iFrObjStatus
                If oTrkCarBill.LoadFromDB(m_lKeyID) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
                    Response.Write(oTrkCarBill.ErrorMessage)
                End If
            Else
                '将缺省值填入
                ShowFrObj()
            End If
        Else
            '当不是第一次登入的时候 
        End If

        '将工具栏放入控件
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' Captions are fetched on every request, postbacks included.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    ''' <summary>
    ''' Does nothing when m_lKeyID is zero or below; the reload means fields not set in SaveToObj
    ''' keep their stored values.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            If oTrkCarBill.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                ' The status update runs only after a successful save.
                If oTrkCarBill.SaveToDB = True Then
                    '修改服务单 包含转仓单状态
                    SubCarBillStatus(m_lKeyID)
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Load
                    If m_bCarBillStatusOK = True Then
                        Response.Write("<script>alert('回单登记成功！');window.close();</script>")
                    End If
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oTrkCarBill.ObjStatus)) & "Save Data Error!" & oTrkCarBill.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & m_lKeyID
            End If
        End If
    End Sub

    ''' <summary>
    ''' The receipt person comes from LG_GetParaStr(101) and the date is always the current time, so
    ''' reopening a bill shows neither stored value.
    ''' </summary>
    Private Sub ShowFrObj()
        txtReceiptCode.Value = oTrkCarBill.ReceiptCode
        mtReceiptPersonNo.Value = G_objService.LG_GetParaStr(101)
        dtReceiptDate.Value = Now()
        txtReceiptNote.Value = oTrkCarBill.ReceiptNote
    End Sub

    ''' <summary>
    ''' Copies back the same four fields that ShowFrObj shows.
    ''' </summary>
    Private Sub SaveToObj()
        oTrkCarBill.ReceiptCode = txtReceiptCode.Value
        oTrkCarBill.ReceiptPersonNo = mtReceiptPersonNo.Value
        oTrkCarBill.ReceiptDate = dtReceiptDate.Value
        oTrkCarBill.ReceiptNote = txtReceiptNote.Value
    End Sub

    ''' <summary>
    ''' Sets CarBillStatus to 215 for the given bill; the Inner Join means a bill with no
    ''' TrkTransBill row is left unchanged.
    ''' </summary>
    Public Sub SubCarBillStatus(ByVal lMyTrkCarBillID As Integer)
        Dim strUpdate As String
        Dim oData As DataTable

        If lMyTrkCarBillID > 0 Then
            strUpdate = ""
            oData = Nothing

            '修改协助单 包含转仓单状态
            strUpdate = "Update"
            strUpdate = strUpdate & vbCrLf & vbTab & "TrkCarBill "
            strUpdate = strUpdate & vbCrLf & "Set "
            strUpdate = strUpdate & vbCrLf & vbTab & "CarBillStatus=215"
            strUpdate = strUpdate & vbCrLf & "From "
            strUpdate = strUpdate & vbCrLf & vbTab & "TrkTransBill Inner Join TrkCarBill On TrkTransBill.TrkCarBillID=TrkCarBill.TrkCarBillID"
            ' The id filter sits in the join condition, so for bill 42 only the rows joining
            ' TrkTransBill to bill 42 are updated.
            strUpdate = strUpdate & vbCrLf & vbTab & "And TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
            If G_objService.DB_ExecUpdateSQL(strUpdate, False) = True Then
                m_bCarBillStatusOK = True
            Else
                m_bCarBillStatusOK = False
                m_strErrorMsg = "Update Status Error!" & "Key=" & lMyTrkCarBillID
            End If
        End If
    End Sub


End Class
