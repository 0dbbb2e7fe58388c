Imports CalvoBex.SysBaseProc
Imports CalvoBex.SysBaseCls
Imports WelraVio.CustomControls
Imports CalvoBex.SysConst
Imports Fennoza.AWWMSMain
Public Class WMSUseWorkerRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Used only when a new record is saved, where it supplies the OrderBillID for the worker
    ''' record.
    ''' </summary>
    Public oOBL As New AWSvcMain.SvcCBWholeBill
    Private oWMSUseWorker As New WMSUseWorker
    Public lOK As Int32 = 0

    ''' <summary>
    ''' The button is hidden for the rest of this response, whatever the outcome, so the returned
    ''' page shows no save button after a click.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oWMSUseWorker.SetService(G_objService)
        oOBL.SetService(G_objService)
        If Not IsPostBack AndAlso m_lKeyID > 0 Then
            If oWMSUseWorker.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oWMSUseWorker.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        BtnSave.Visible = False
        If m_lKeyID > 0 Then
            ' Reloading the stored record first means only the fields set by SaveToObj change on
            ' an edit.
            If oWMSUseWorker.LoadFromDB(m_lKeyID) = True Then
                '3. 处理一个业务加载的所有信息
                '    a. 从表单对象中更新到对象中
                SaveToObj()
                'b. 保存对象
                If oWMSUseWorker.SaveToDB() = True Then
                    '正常保存
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSUseWorker.ObjStatus) & "Save Data Error!" & _
                        oWMSUseWorker.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & _
                        oWMSUseWorker.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            'b. 增加一条业务对象
            If oOBL.SaveToDB() = False Then
                m_strErrorMsg = "Save Bill Error!"
                Exit Sub
            End If

            'd. 处理整个表单的值
            oWMSUseWorker.OrderBillID = oOBL.Obj_OrderBill.OrderBillID
            ' The bill has already been saved, so its OrderBillID can be linked here; the inner
            ' type is fixed at 34 before the form values are copied in.
            oWMSUseWorker.WKInnerType = 34
            SaveToObj()
            'd. 保存对象
            If oWMSUseWorker.SaveToDB() = True Then
                ' After the first save, the page is re-initialised with the new WorkerID as its
                ' key.
                PageAfterSaveInit(oWMSUseWorker.WorkerID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oWMSUseWorker.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the seven stored fields into the controls, the reverse of SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        With oWMSUseWorker
            ctWorkerType.Value = .WorkerType
            mtWorkerNo.Value = .WorkerNo
            txtWorkerNote.Value = .WorkerNote
            txtRepairCode.Value = .RepairCode
            nmUnitPrice.Value = .UnitPrice
            nmTotalAmount.Value = .TotalAmount
            nmTotalWorkerCount.Value = .TotalWorkerCount

        End With
    End Sub

    ''' <summary>
    ''' MakingDate becomes today's date with no time on every save, edits included. TotalAmount is
    ''' taken as typed and is not worked out from count times price.
    ''' </summary>
    Private Sub SaveToObj()
        With oWMSUseWorker
            .WorkerType = ctWorkerType.Value
            .WorkerNo = mtWorkerNo.Value
            .WorkerNote = txtWorkerNote.Value
            .RepairCode = txtRepairCode.Value
            .MakingDate = Now.Date
            .UnitPrice = nmUnitPrice.Value
            .TotalAmount = nmTotalAmount.Value
            .TotalWorkerCount = nmTotalWorkerCount.Value

        End With
    End Sub

End Class
