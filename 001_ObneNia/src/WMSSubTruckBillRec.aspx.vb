Imports CalvoBex
Imports Newtonsoft.Json
Imports CalvoBex.ConstAll


Partial Public Class WMSSubTruckBillRec
    Inherits WelraVio.SysPageBase


    ''' <summary>
    ''' The one bill object behind the page. ShowFrObj copies its properties into the controls,
    ''' SaveToObj copies the controls back, and the save handler writes it to the database.
    ''' </summary>
    Private oSvcTruckBill As New AWSvcMain.SvcTruckBill
    ''' <summary>
    ''' Key of the order bill this transport bill belongs to. ShowFrObj uses it to look up the
    ''' order's totals, and a new bill is linked to the order through it.
    ''' </summary>
    Private lOBLID As Integer
    ''' <summary>
    ''' Set to 1 at the end of every save click, whether or not the save succeeded, so it shows
    ''' that a save ran, not that it worked.
    ''' </summary>
    Public lOK As Integer

    Public Sub New()
        ' Page_Load is attached to the Load event here rather than with a Handles clause.
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oSvcTruckBill to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oSvcTruckBill.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oSvcTruckBill.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oSvcTruckBill.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub

    '**************************************************************
    ' 功能说明：单击【保存】按钮事件
    '**************************************************************
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bReturn As Boolean

        ' A positive key means an existing bill. The bill is reloaded first, so properties the
        ' page does not edit keep their stored values when SaveToObj overwrites the rest.
        If m_lKeyID > 0 Then
            bReturn = oSvcTruckBill.LoadFromDB(m_lKeyID)
            If bReturn = True Then
                Call SaveToObj()

                bReturn = oSvcTruckBill.SaveToDB(1, -1)
                If bReturn = True Then
                    ' Only an update records the SaveData status in ViewState; the new-bill
                    ' branch leaves ViewState unchanged.
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SaveData
                Else
                    ' The object's status is added to the message to show what state the
                    ' failed save left the object in.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oSvcTruckBill.ObjStatus) & "Save Data Error!" & oSvcTruckBill.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oSvcTruckBill.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            Call SaveToObj()
            ' The order link is set after SaveToObj, because SaveToObj copies only page fields
            ' and never the order key.
            oSvcTruckBill.OrderBillID = lOBLID
            bReturn = oSvcTruckBill.SaveToDB(1, -1)
            If bReturn = True Then
            Else
                m_strErrorMsg = "Save Data Error!" & oSvcTruckBill.ErrorMessage
            End If
        End If

        lOK = 1
    End Sub


    ''' <summary>
    ''' Copies the bill into the controls, then replaces any zero tracked quantity, weight or
    ''' volume with the order's totals.
    ''' </summary>
    Private Sub ShowFrObj()
        Dim iQty As Integer
        Dim decWeightCount As Decimal
        Dim decVolumnCount As Decimal
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        ctStatusTruckFlag.Value = oSvcTruckBill.StatusTruckFlag
        nmDistantCount.Value = oSvcTruckBill.DistantCount
        txtTruckCode.Value = oSvcTruckBill.TruckCode
        txtSendCompanyNo.Value = oSvcTruckBill.SendCompanyNo
        mtMakingPersonNo.Value = oSvcTruckBill.MakingPersonNo
        dtMakingDate.Value = oSvcTruckBill.MakingDate
        txtClassNo.Value = oSvcTruckBill.ClassNo
        txtRetComPanyNo.Value = oSvcTruckBill.RetCompanyNo
        ctTruckCarType.Value = oSvcTruckBill.TruckCarType
        ctTruckBillType.Value = oSvcTruckBill.TruckBillType
        nmBadQtyCount.Value = oSvcTruckBill.BadQtyCount
        nmCarQtyCount.Value = oSvcTruckBill.CarQtyCount
        mtTruckCompanyNo.Value = oSvcTruckBill.TruckCompanyNo
        dtTrkResultDate.Value = oSvcTruckBill.TrkResultDate
        nmTrkQtyCount.Value = oSvcTruckBill.TrkQtyCount
        nmTrkWeightCount.Value = oSvcTruckBill.TrkWeightCount
        nmTrkVolumnCount.Value = oSvcTruckBill.TrkVolumnCount
        txtGettingAddress.Value = oSvcTruckBill.GettingAddress
        txtTrkLinkMan.Value = oSvcTruckBill.GetContactor
        txtTrkTel.Value = oSvcTruckBill.GetTel
        dtGetBegDate.Value = oSvcTruckBill.GetBegDate
        txtSendingAddress.Value = oSvcTruckBill.SendingAddress
        txtSendContactor.Value = oSvcTruckBill.SendContactor
        txtSendTel.Value = oSvcTruckBill.SendTel
        dtSendBegDate.Value = oSvcTruckBill.SendBegDate
        txtTruckNote.Value = oSvcTruckBill.TruckNote
        txtProcessNote.Value = oSvcTruckBill.ProcessNote


        ' ISNULL turns missing totals into 0. The join goes from the order bill to its
        ' quantity row through OrderQuantityID, and only the first row returned is read.
        strSQL = "Select ISNULL(QuantityCount,0),ISNULL(WeightCount,0),ISNULL(VolumnCount,0) from SvcOrderQuantity a inner join SvcOrderBill b on a.OrderQuantityID=b.OrderQuantityID where b.OrderBillID=" & lOBLID
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' With no matching row, the three totals keep their default of 0, so zero fields on
        ' the page stay zero.
        If rsTmp.EOF = False Then
            iQty = G_objService.SB_MyVal(rsTmp(0).Value)
            decWeightCount = G_objService.SB_MyVal(rsTmp(1).Value)
            decVolumnCount = G_objService.SB_MyVal(rsTmp(2).Value)
        End If
        rsTmp.Close()

        ' The test reads the bill object, not the control, because the control was already set
        ' from the object above. For example, a stored 0 with an order quantity of 12 shows
        ' 12, while a stored 5 keeps 5.
        If oSvcTruckBill.TrkQtyCount = 0 Then
            nmTrkQtyCount.Value = iQty
        End If
        If oSvcTruckBill.TrkWeightCount = 0 Then
            nmTrkWeightCount.Value = decWeightCount
        End If
        If oSvcTruckBill.TrkVolumnCount = 0 Then
            nmTrkVolumnCount.Value = decVolumnCount
        End If
    End Sub

    '**************************************************************
    ' 功能说明：单击【保存】按钮事件,将页面上的内容，赋值到对象
    '**************************************************************
    Private Sub SaveToObj()
        ' Mirrors ShowFrObj control for control, so a default shown from the order totals is
        ' saved as the bill's own value. For example, a displayed 12 becomes TrkQtyCount = 12.
        oSvcTruckBill.StatusTruckFlag = ctStatusTruckFlag.Value
        oSvcTruckBill.DistantCount = nmDistantCount.Value
        oSvcTruckBill.TruckCode = txtTruckCode.Value
        oSvcTruckBill.SendCompanyNo = txtSendCompanyNo.Value
        oSvcTruckBill.MakingPersonNo = mtMakingPersonNo.Value
        oSvcTruckBill.MakingDate = dtMakingDate.Value
        oSvcTruckBill.ClassNo = txtClassNo.Value
        oSvcTruckBill.RetCompanyNo = txtRetComPanyNo.Value
        oSvcTruckBill.TruckCarType = ctTruckCarType.Value
        oSvcTruckBill.TruckBillType = ctTruckBillType.Value
        oSvcTruckBill.BadQtyCount = nmBadQtyCount.Value
        oSvcTruckBill.CarQtyCount = nmCarQtyCount.Value
        oSvcTruckBill.TruckCompanyNo = mtTruckCompanyNo.Value
        oSvcTruckBill.TrkResultDate = dtTrkResultDate.Value
        oSvcTruckBill.TrkQtyCount = nmTrkQtyCount.Value
        oSvcTruckBill.TrkWeightCount = nmTrkWeightCount.Value
        oSvcTruckBill.TrkVolumnCount = nmTrkVolumnCount.Value
        oSvcTruckBill.GettingAddress = txtGettingAddress.Value
        ' The receiving contact and phone controls map to GetContactor and GetTel, and this
        ' pairing must match the one in ShowFrObj.
        oSvcTruckBill.GetContactor = txtTrkLinkMan.Value
        oSvcTruckBill.GetTel = txtTrkTel.Value
        oSvcTruckBill.GetBegDate = dtGetBegDate.Value
        oSvcTruckBill.SendingAddress = txtSendingAddress.Value
        oSvcTruckBill.SendContactor = txtSendContactor.Value
        oSvcTruckBill.SendTel = txtSendTel.Value
        oSvcTruckBill.SendBegDate = dtSendBegDate.Value
        oSvcTruckBill.TruckNote = txtTruckNote.Value
        oSvcTruckBill.ProcessNote = txtProcessNote.Value
    End Sub
End Class
