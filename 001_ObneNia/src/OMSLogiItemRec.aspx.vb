Imports CalvoBex.SysConst
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Partial Public Class OMSLogiItemRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Created fresh on every request, so each handler has to load it or fill it before saving; its
    ''' values do not carry over between postbacks.
    ''' </summary>
    Public oLogiItem As New AWSvcMain.OMSLogiItem

    ''' <summary>
    ''' On the first request only, the controls are filled from the stored row when m_lKeyID is
    ''' above zero, or from the blank object for a new line. On postbacks the controls keep their
    ''' posted values. The service is attached before any load or save call on the object.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oLogiItem.SetService(G_objService)
        If Page.IsPostBack = False Then
            If m_lKeyID > 0 Then
                If oLogiItem.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    ' A failed load stores the message and also writes it straight into the
                    ' response; the controls are then left unfilled.
                    m_strErrorMsg = "Load Data Error!" & oLogiItem.ErrorMessage
                    Page.Response.Write(oLogiItem.ErrorMessage)
                End If
            Else
                Call ShowFrObj()
            End If
        Else
        End If
        ' Each entry has the form "event|handler", so keyup on these fields runs the browser-side
        ' OnCheckAmount. Package count, per-unit net weight and the total fields are not wired, so
        ' editing them triggers no recalculation.
        nmLogiQtyPerPkg.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemPerVol.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemPerWT.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemLen.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemWid.AttEvents = "onkeyup|OnCheckAmount()"
        nmLogiItemHei.AttEvents = "onkeyup|OnCheckAmount()"
        ' Button text and tooltip are looked up by caption ID on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        mtLogiItemCargoNo.SelPara = "MTMaterialNo"
        ' The permission check runs on every request, after the controls are filled and their
        ' events are set.
        PrvCheck()
    End Sub

    ''' <summary>
    ''' For an existing line, the stored row is loaded first because oLogiItem starts blank on each
    ''' postback. The form values are then written over it and saved. For a new line, the object is
    ''' filled from the form and inserted.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bl As Boolean
        If m_lKeyID > 0 Then
            bl = oLogiItem.LoadFromDB(m_lKeyID)
            If bl Then
                Call SaveToObj()
                bl = oLogiItem.SaveToDB()
                If bl Then
                    ' The object status in ViewState is set back to Normal only after a successful
                    ' save.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.Normal
                Else
                    ' The message includes the object's numeric status to help trace why the save
                    ' was refused.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oLogiItem.ObjStatus)) & "Save Data Error!" & oLogiItem.ErrorMessage
                End If
            Else
                ' If the reload fails, nothing is written and the key is appended to the message.
                m_strErrorMsg = "Save Data But Load Error!" & oLogiItem.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' The parent order link is set only when m_lFatherID is above zero; otherwise
            ' LogiOrderID keeps its default and the save still goes ahead.
            bl = m_lFatherID > 0
            If bl Then
                oLogiItem.LogiOrderID = m_lFatherID
            End If
            Call SaveToObj()
            bl = oLogiItem.SaveToDB()
            If bl Then
                ' LogiItemID is read only after SaveToDB has succeeded, and it is passed as a
                ' string to the after-save setup.
                Call PageAfterSaveInit(CStr(oLogiItem.LogiItemID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oLogiItem.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies every object field into its control. It must stay field-for-field in step with
    ''' SaveToObj: a field present in only one of the two would be shown but never saved, or saved
    ''' without being shown.
    ''' </summary>
    Private Sub ShowFrObj()
        ctLogiItemType.Value = oLogiItem.LogiItemType
        txtLogiItemRow.Value = oLogiItem.LogiItemRow
        nmLogiItemQty.Value = oLogiItem.LogiItemQty
        nmLogiItemPri.Value = oLogiItem.LogiItemPri
        nmLogiItemAmount.Value = oLogiItem.LogiItemAmount
        mtLogiItemCargoNo.Value = oLogiItem.LogiItemCargoNo
        txtLogiItemStyleNo.Value = oLogiItem.LogiItemStyleNo
        txtLogiItemCodeNo.Value = oLogiItem.LogiItemCodeNo
        txtLogiItemCargoModel.Value = oLogiItem.LogiItemCargoModel
        txtLogiItemDesc.Value = oLogiItem.LogiItemDesc
        txtLogiItemNote.Value = oLogiItem.LogiItemNote
        ctLogiItemStatus.Value = oLogiItem.LogiItemStatus
        nmLogiItemLen.Value = oLogiItem.LogiItemLen
        nmLogiItemWid.Value = oLogiItem.LogiItemWid
        nmLogiItemHei.Value = oLogiItem.LogiItemHei
        nmLogiItemPerVol.Value = oLogiItem.LogiItemPerVol
        nmLogiItemPerNetWT.Value = oLogiItem.LogiItemPerNetWT
        nmLogiItemPerWT.Value = oLogiItem.LogiItemPerWT
        nmLogiItemWT.Value = oLogiItem.LogiItemWT
        nmLogiItemVol.Value = oLogiItem.LogiItemVol
        nmLogiPkgQty.Value = oLogiItem.LogiPkgQty
        nmLogiQtyPerPkg.Value = oLogiItem.LogiQtyPerPkg
        txtLogiItemColor.Value = oLogiItem.LogiItemColor
        txtLogiItemCode.Value = oLogiItem.LogiItemCode
        txtLogiItemHSCode.Value = oLogiItem.LogiItemHSCode
        txtLocationNote.Value = oLogiItem.LocationNote
        dtProductionDate.Value = oLogiItem.ProductionDate
        dtExpiryDate.Value = oLogiItem.ExpiryDate
        txtLogiItemPackage.Value = oLogiItem.LogiItemPackage
        mtLoadingAddrNo.Value = oLogiItem.LoadingAddrNo
        mtDeliveryAddrNo.Value = oLogiItem.DeliveryAddrNo
        txtLogiItemMatch1No.Value = oLogiItem.LogiItemMatch1No
        txtLogiItemMatch2No.Value = oLogiItem.LogiItemMatch2No
        txtLogiItemMatch3No.Value = oLogiItem.LogiItemMatch3No
        txtLogiItemMatch4No.Value = oLogiItem.LogiItemMatch4No
        txtLogiItemMatch5No.Value = oLogiItem.LogiItemMatch5No
        txtLogiItemMatch6No.Value = oLogiItem.LogiItemMatch6No
        txtLogiItemMatch7No.Value = oLogiItem.LogiItemMatch7No
    End Sub
    ''' <summary>
    ''' Copies every control back into the object, including the amount, total weight and total
    ''' volume exactly as posted. This page does not recompute them, so the stored totals are
    ''' whatever the browser calculation or the user left in those fields.
    ''' </summary>
    Private Sub SaveToObj()
        oLogiItem.LogiItemType = ctLogiItemType.Value
        oLogiItem.LogiItemRow = txtLogiItemRow.Value
        oLogiItem.LogiItemQty = nmLogiItemQty.Value
        oLogiItem.LogiItemPri = nmLogiItemPri.Value
        oLogiItem.LogiItemAmount = nmLogiItemAmount.Value
        oLogiItem.LogiItemCargoNo = mtLogiItemCargoNo.Value
        oLogiItem.LogiItemStyleNo = txtLogiItemStyleNo.Value
        oLogiItem.LogiItemCodeNo = txtLogiItemCodeNo.Value
        oLogiItem.LogiItemCargoModel = txtLogiItemCargoModel.Value
        oLogiItem.LogiItemDesc = txtLogiItemDesc.Value
        oLogiItem.LogiItemNote = txtLogiItemNote.Value
        oLogiItem.LogiItemStatus = ctLogiItemStatus.Value
        oLogiItem.LogiItemLen = nmLogiItemLen.Value
        oLogiItem.LogiItemWid = nmLogiItemWid.Value
        oLogiItem.LogiItemHei = nmLogiItemHei.Value
        oLogiItem.LogiItemPerVol = nmLogiItemPerVol.Value
        oLogiItem.LogiItemPerNetWT = nmLogiItemPerNetWT.Value
        oLogiItem.LogiItemPerWT = nmLogiItemPerWT.Value
        oLogiItem.LogiItemWT = nmLogiItemWT.Value
        oLogiItem.LogiItemVol = nmLogiItemVol.Value
        oLogiItem.LogiPkgQty = nmLogiPkgQty.Value
        oLogiItem.LogiQtyPerPkg = nmLogiQtyPerPkg.Value
        oLogiItem.LogiItemColor = txtLogiItemColor.Value
        oLogiItem.LogiItemCode = txtLogiItemCode.Value
        oLogiItem.LogiItemHSCode = txtLogiItemHSCode.Value
        oLogiItem.LocationNote = txtLocationNote.Value
        oLogiItem.ProductionDate = dtProductionDate.Value
        oLogiItem.ExpiryDate = dtExpiryDate.Value
        oLogiItem.LogiItemPackage = txtLogiItemPackage.Value
        oLogiItem.LoadingAddrNo = mtLoadingAddrNo.Value
        oLogiItem.DeliveryAddrNo = mtDeliveryAddrNo.Value
        oLogiItem.LogiItemMatch1No = txtLogiItemMatch1No.Value
        oLogiItem.LogiItemMatch2No = txtLogiItemMatch2No.Value
        oLogiItem.LogiItemMatch3No = txtLogiItemMatch3No.Value
        oLogiItem.LogiItemMatch4No = txtLogiItemMatch4No.Value
        oLogiItem.LogiItemMatch5No = txtLogiItemMatch5No.Value
        oLogiItem.LogiItemMatch6No = txtLogiItemMatch6No.Value
        oLogiItem.LogiItemMatch7No = txtLogiItemMatch7No.Value
    End Sub

    ''' <summary>
    ''' Passes 0 and the item object to the shared permission check on every request.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oLogiItem)
    End Sub
End Class
