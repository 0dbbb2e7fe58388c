Partial Public Class WMSInPreItemSepRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Item business object shared by the page's methods: DoSave loads it by lKey and splits it,
    ''' ShowFrObj copies its fields into the controls, SaveToObj copies them back, and PrvCheck
    ''' passes it to the object check. It is created again with each page instance.
    ''' </summary>
    Dim oWMSInPreItem As New Fennoza.AWWMSMain.WMSInPreItem
    Dim oWMSInPreMain As New Fennoza.AWWMSMain.WMSInPreMain
    Dim lPreMainID As Integer = -1
    Dim lOrderBillID As Integer = -1
    Public lNewFlag As Integer = 0
    Public lMinCount As Integer = 0
    Public strCheckForm As String
    Public CheckValue As Integer = 35215
    ''' <summary>
    ''' Key of the item line being split. It must hold that line's key before BtnSave posts back,
    ''' because DoSave loads the line by it.
    ''' </summary>
    Public lKey As Integer

    ''' <summary>
    ''' Set to 1 after every save click, even when the split was refused or failed.
    ''' </summary>
    Public lOK As Integer

    Public Sub New()
        ' The load handler is attached here, so it runs on every request to this page.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the item to the service and takes its key (MainKey) as lKey, which the split reads; the
    ''' first request shows the item, as WMSInItemSepRec does.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oWMSInPreItem.SetService(G_objService)
        lKey = G_objService.SB_MyVal(Request("MainKey"))
        If Not IsPostBack Then
            If lKey > 0 Then
                If oWMSInPreItem.LoadFromDB(lKey) Then
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oWMSInPreItem.ErrorMessage
                End If
            Else
                ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        strCheckForm = G_objService.CK_GetFormInputChk(CheckValue)
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The Boolean result of DoSave is ignored. DoSave never assigns a return value, so it
        ' always yields False.
        DoSave()
        lOK = 1
    End Sub

    Private Function DoSave() As Boolean
        If oWMSInPreItem.LoadFromDB(lKey) Then

            ' The form values are checked against the stored line just reloaded from the database,
            ' not against what the form first showed. Or evaluates all three comparisons. With a
            ' stored quantity of 10, entering 10 passes and entering 12 is refused; a value equal
            ' to the original is allowed.
            If nmInPreItemTolVol.Value > oWMSInPreItem.InPreItemTolVol Or nmInPreItemTolWt.Value > oWMSInPreItem.InPreItemTolWt Or nmInPreItemQty.Value > oWMSInPreItem.InPreItemQty Then

                Response.Write("<script>alert('拆分失败！输入件重体不能大于原来值！');</script>")
                ' Exiting here skips the window.close script, so the window stays open with the
                ' alert.
                Exit Function
            Else
                ' Passes the note, the split quantity, the match number, the volume and the weight
                ' for the new line. A result greater than 0 counts as success.
                If oWMSInPreItem.MakeSeperate(lKey, txtInPreItemNote.Value, CDec(nmInPreItemQty.Value), strInPreItemMatch1No.Value, CDec(nmInPreItemTolVol.Value), CDec(nmInPreItemTolWt.Value)) > 0 Then
                    m_strErrorMsg = "拆分成功！"
                Else
                    m_strErrorMsg = oWMSInPreItem.ErrorMessage
                End If
            End If


        Else
            m_strErrorMsg = oWMSInPreItem.ErrorMessage
        End If
        ' Reached after a split attempt or a failed load, but not after the refusal above, so the
        ' window closes once m_strErrorMsg is set.
        Response.Write("<script>window.close();</script>")
    End Function
    ''' <summary>
    ''' Fills the form from oWMSInPreItem, so the item must already be loaded. The cargo number goes
    ''' into both the mt and txt cargo controls.
    ''' </summary>
    Private Sub ShowFrObj()
        txtInPreItemColor.Value = oWMSInPreItem.InPreItemColor
        txtInPreItemCode.Value = oWMSInPreItem.InPreItemCode
        txtInPreItemCargoModel.Value = oWMSInPreItem.InPreItemCargoModel
            nmInPreItemPri.Value = oWMSInPreItem.InPreItemPri
            nmInPreItemAmount.Value = oWMSInPreItem.InPreItemAmount
        mtInPreItemCargoNo.Value = oWMSInPreItem.InPreItemCargoNo
        txtInPreItemCargoNo.Value = oWMSInPreItem.InPreItemCargoNo

        txtInPreItemNote.Value = oWMSInPreItem.InPreItemNote
            nmInPreItemLength.Value = oWMSInPreItem.InPreItemLength
            nmInPreItemWidth.Value = oWMSInPreItem.InPreItemWidth
            nmInPreItemHeight.Value = oWMSInPreItem.InPreItemHeight
            nmInPreItemVolumn.Value = oWMSInPreItem.InPreItemVolumn
            nmInPreItemWeight.Value = oWMSInPreItem.InPreItemWeight
            nmInPreItemTolWt.Value = oWMSInPreItem.InPreItemTolWt
            nmInPreItemTolVol.Value = oWMSInPreItem.InPreItemTolVol
            ' The package quantity is always shown as 1 and is not taken from the item.
            nmInPrePackageQty.Value = 1
            nmInPreItemQty.Value = oWMSInPreItem.InPreItemQty
        txtInPreItemHSCode.Value = oWMSInPreItem.InPreItemHSCode

        txtLocationNote.Value = oWMSInPreItem.LocationNote
            nmInPreQtyPrePackage.Value = oWMSInPreItem.InPreQtyPerPackage

            nmInPreItemNetWt.Value = oWMSInPreItem.InPreItemNetWt
        txtInPreItemCodeNo.Value = oWMSInPreItem.InPreItemCodeNo
        txtInPreItemStyleNo.Value = oWMSInPreItem.InPreItemStyleNo
        dtProductionDate.Value = oWMSInPreItem.ProductionDate
        ctInPreItemStatus.Value = oWMSInPreItem.InPreItemStatus
        nmInPrePCSPerPallet.Value = oWMSInPreItem.InPrePCSPerPallet
        txtPackageName.Value = oWMSInPreItem.PackageName
        strInPreItemMatch1No.Value = oWMSInPreItem.InPreItemMatch1No
    End Sub

    ''' <summary>
    ''' The reverse of ShowFrObj. Numeric controls are converted with CDec, and the cargo name is
    ''' looked up rather than read from the form.
    ''' </summary>
    Private Sub SaveToObj()
        oWMSInPreItem.InPreItemColor = txtInPreItemColor.Value
        oWMSInPreItem.InPreItemCode = txtInPreItemCode.Value
        oWMSInPreItem.InPreItemCargoModel = txtInPreItemCargoModel.Value
            oWMSInPreItem.InPreItemPri = CDec(nmInPreItemPri.Value)
            oWMSInPreItem.InPreItemAmount = CDec(nmInPreItemAmount.Value)
            oWMSInPreItem.InPreItemCargoNo = mtInPreItemCargoNo.Value
            Dim strSQL As String
            Dim rs As ADODB.Recordset
            ' Single quotes in the material number are doubled so the value stays inside one SQL
            ' string literal.
            strSQL = "SELECT * FROM MTMaterial where MaterialNo='" & Replace(mtInPreItemCargoNo.Value, "'", "''") & "' "
            rs = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' Takes MaterialNameC from the current row of the result and trims it with SB_MyTrim.
            oWMSInPreItem.InPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("MaterialNameC").Value)
            oWMSInPreItem.InPreItemNote = txtInPreItemNote.Value
            oWMSInPreItem.InPreItemLength = CDec(nmInPreItemLength.Value)
            oWMSInPreItem.InPreItemWidth = CDec(nmInPreItemWidth.Value)
            oWMSInPreItem.InPreItemHeight = CDec(nmInPreItemHeight.Value)
            oWMSInPreItem.InPreItemVolumn = CDec(nmInPreItemVolumn.Value)
            oWMSInPreItem.InPreItemWeight = CDec(nmInPreItemWeight.Value)
            oWMSInPreItem.InPreItemTolWt = CDec(nmInPreItemTolWt.Value)
            oWMSInPreItem.InPreItemTolVol = CDec(nmInPreItemTolVol.Value)
            oWMSInPreItem.InPrePackageQty = CDec(nmInPrePackageQty.Value)
            oWMSInPreItem.InPreItemQty = CDec(nmInPreItemQty.Value)

        oWMSInPreItem.InPreItemHSCode = txtInPreItemHSCode.Value

        oWMSInPreItem.LocationNote = txtLocationNote.Value
            oWMSInPreItem.InPreQtyPerPackage = CDec(nmInPreQtyPrePackage.Value)

            oWMSInPreItem.InPreItemNetWt = CDec(nmInPreItemNetWt.Value)
        oWMSInPreItem.InPreItemCodeNo = txtInPreItemCodeNo.Value
        oWMSInPreItem.InPreItemStyleNo = txtInPreItemStyleNo.Value
        oWMSInPreItem.ProductionDate = dtProductionDate.Value
        oWMSInPreItem.InPreItemStatus = ctInPreItemStatus.Value
        oWMSInPreItem.InPrePCSPerPallet = CDec(nmInPrePCSPerPallet.Value)
        oWMSInPreItem.PackageName = txtPackageName.Value
        oWMSInPreItem.InPreItemMatch1No = strInPreItemMatch1No.Value
    End Sub
    ''' <summary>
    ''' Runs the base page's object check on the item, then the form check, both with the same code.
    ''' </summary>
    Private Sub PrvCheck()
        Call PageChkPrvObject(7500101, oWMSInPreItem)
        Call PageChkPrvForm(7500101)
    End Sub
End Class
