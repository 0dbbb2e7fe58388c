' Edits one TsMatCustomer record, which links a material to a customer, through a server-side
' form. Page_Load reads the key and the prefill values on every request, so the save handler sees
' the same key on postback. ShowFrObj copies the object into the form controls and SaveToObj
' copies them back; the two map the same fields. A positive MainKey edits an existing record, and
' anything else creates a new one.
Imports System
Imports ADODB
Imports Fennoza.SysInterface
Imports Fennoza.RenveTor
Imports Fennoza.AWWMSMain
 
Public Class TsMatCustomerRec
    Inherits WelraVio.SysPageBase

    Dim lKey As Integer
    Dim lID As String
    Dim strCustomerNo As String
    Public oTsMatCustomer As New TsMatCustomer
    
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These are read on postbacks too, because BtnSave_ServerClick relies on lKey and runs
        ' after Page_Load.
        lKey = G_objService.SB_MyVal(Request("MainKey"))
        lID = G_objService.SB_MyTrim(Request("MainID"))
        strCustomerNo = G_objService.SB_MyTrim(Request("CustomerNo"))
        oTsMatCustomer.SetService(G_objService)
        If Not IsPostBack Then
            If lKey > 0 Then
                If oTsMatCustomer.LoadFromDB(lKey) = True Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oTsMatCustomer.ErrorMessage
                    Response.Write(oTsMatCustomer.ErrorMessage)
                End If
            Else
                ' A new record starts with the current time and the person number from system
                ' parameter 101.
                oTsMatCustomer.LatestDate = Now()
                oTsMatCustomer.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()

                ' These prefills run after ShowFrObj so the query-string customer and material
                ' replace the empty values shown from the new object.
                mtCustomerNo.Value = strCustomerNo
                mtMaterialNo.Value = lID
            End If
        End If
    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If lKey > 0 Then
            ' Reloading before SaveToObj keeps the stored values of any properties the form does
            ' not set, and reuses the loaded state for the update.
            If oTsMatCustomer.LoadFromDB(lKey) = True Then
                SaveToObj()
                If oTsMatCustomer.SaveToDB() = False Then
                    m_strErrorMsg = "Save Data Error!" & oTsMatCustomer.ErrorMessage
                End If
            Else
                m_strErrorMsg = "objStatus=" & Convert.ToString(oTsMatCustomer.ObjStatus) & "Save Data Error!" & oTsMatCustomer.ErrorMessage
            End If
        Else
            SaveToObj()
            ' Status 0 is set only on this new-record path, just before SaveToObj's values are
            ' saved.
            oTsMatCustomer.ObjStatus = 0
            If oTsMatCustomer.SaveToDB() = True Then
            Else
                G_objService.Sys_WriteDebug("oTsMatCustomer", "FF")
                m_strErrorMsg = "Save Data Error!" & oTsMatCustomer.ErrorMessage
            End If
        End If
    End Sub
    Private Sub ShowFrObj()
        mtMaterialNo.Value = oTsMatCustomer.MaterialNo
        txtCargoStyleNo.Value = oTsMatCustomer.CargoStyleNo
        txtCargoCodeNo.Value = oTsMatCustomer.CargoCodeNo
        mtCustomerNo.Value = oTsMatCustomer.CustomerNo
        txtBarCode.Value = oTsMatCustomer.BarCode
        txtAlertMax.Value = oTsMatCustomer.AlterMax
        txtAlertMin.Value = oTsMatCustomer.AlertMin
        txtNote.Value = oTsMatCustomer.Note

        ctValidFlag.Value = oTsMatCustomer.ValidFlag
        mtMakingPersonNo.Value = oTsMatCustomer.MakingPersonNo
        dtLatestDate.Value = oTsMatCustomer.LatestDate
        
    End Sub
    Private Sub SaveToObj()
        If lKey > 0 Then
            ' The ID is assigned only for an existing key; a new record leaves it as the object
            ' sets it.
            oTsMatCustomer.TsMatCustomerID = lKey
        End If

        oTsMatCustomer.MaterialNo = mtMaterialNo.Value
        oTsMatCustomer.CargoStyleNo = txtCargoStyleNo.Value
        oTsMatCustomer.CargoCodeNo = txtCargoCodeNo.Value
        oTsMatCustomer.CustomerNo = mtCustomerNo.Value
        oTsMatCustomer.BarCode = txtBarCode.Value
        oTsMatCustomer.AlterMax = txtAlertMax.Value
        oTsMatCustomer.AlertMin = txtAlertMin.Value
        oTsMatCustomer.Note = txtNote.Value

        oTsMatCustomer.ValidFlag = ctValidFlag.Value
        oTsMatCustomer.MakingPersonNo = mtMakingPersonNo.Value
        oTsMatCustomer.LatestDate = dtLatestDate.Value
        
    End Sub
End Class
