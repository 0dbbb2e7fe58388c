Imports System.Web.UI
Imports Fennoza.AWWMSMain.WMSInPreItem
Imports Fennoza.AWWMSMain.WMSInPreMain
Imports WelraVio.CustomControls
''' <summary>
''' Edits one expected item of an inbound notice on an ASP.NET page: Page_Load reads the parent
''' notice and order bill ids from the query string, loads the item when a key is present, and fills
''' the controls through ShowFrObj. On save, DoSave reloads the item, copies the controls back
''' through SaveToObj and writes it, or for a new item attaches it to the parent ids first. After
''' every load the parent notice is checked, and the form is locked once that notice has an inbound
''' record. BtnNew passes the same parent ids forward so the next item lands on the same notice.
''' </summary>
Class WMSInPreItemRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the item being edited; it is reloaded on every request, so nothing in it survives
    ''' between postbacks.
    ''' </summary>
    Dim oWMSInPreItem As New Fennoza.AWWMSMain.WMSInPreItem
    ''' <summary>
    ''' Loaded only to decide whether the form must be locked.
    ''' </summary>
    Dim oWMSInPreMain As New Fennoza.AWWMSMain.WMSInPreMain
    ''' <summary>
    ''' Parent notice id from the query string or the loaded item; -1 stands for none and is passed
    ''' on as such by BtnNew.
    ''' </summary>
    Dim lPreMainID As Integer = -1
    Dim lOrderBillID As Integer = -1
    ''' <summary>
    ''' Set to 1 once a save has been attempted, whether or not SaveToDB succeeded.
    ''' </summary>
    Public lOK As Integer = 0
    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        oWMSInPreItem.SetService(G_objService)
        ' A query value of 0 is mapped to -1 so both ids share a single "none" value.
        lPreMainID = G_objService.SB_MyVal(Request.Item("MyID"))
        If (lPreMainID = 0) Then lPreMainID = -1
        lOrderBillID = G_objService.SB_MyVal(Request.Item("OrderBillID"))
        If (lOrderBillID = 0) Then lOrderBillID = -1
        If Not Page.IsPostBack Then
            If m_lKeyID > 0 Then
                ' An existing item overrides the query-string ids with the parent ids stored on
                ' the item.
                If (oWMSInPreItem.LoadFromDB(m_lKeyID) = True) Then
                    lPreMainID = oWMSInPreItem.InPreMainID
                    lOrderBillID = oWMSInPreItem.OrderBillID
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oWMSInPreItem.ErrorMessage
                    Response.Write(oWMSInPreItem.ErrorMessage)
                End If
            Else
                ' A new item starts with today's production date; every other field keeps the
                ' object's defaults.
                oWMSInPreItem.ProductionDate = Now()
                Call ShowFrObj()
            End If
        Else
            If m_lKeyID > 0 Then
                ' The postback reload refreshes the parent ids for BtnNew and sets InPreMainID for
                ' the lock check below; the controls keep the posted values because ShowFrObj is
                ' not called.
                If (oWMSInPreItem.LoadFromDB(m_lKeyID) = True) Then
                    lPreMainID = oWMSInPreItem.InPreMainID
                    lOrderBillID = oWMSInPreItem.OrderBillID
                End If
            End If
        End If
        ' Each "event|handler" pair makes a keystroke in the quantity, volume, weight and price
        ' fields call the client-side OnCheckAmount.
        nmInPreQtyPrePackage.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemVolumn.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemWeight.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        ' Makes the goods picker select from the material numbers, the same table SaveToObj reads
        ' the name from.
        mtInPreItemCargoNo.SelPara = "MTMaterialNo"
        'The following fields calculate the total price of the Volumn
        nmInPreItemLength.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemWidth.AttEvents = "onkeyup|OnCheckAmount()"
        nmInPreItemHeight.AttEvents = "onkeyup|OnCheckAmount()"

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008) 'Save
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009) 'Save
        ' Sets the input check index before PrvCheck runs the permission checks.
        m_lInputChkIdx = 45001
        PrvCheck()
        ' Only an item that already has a parent notice is checked; a new item has no InPreMainID
        ' on the object, so its form is never locked here.
        If (oWMSInPreItem.InPreMainID > 0) Then
            oWMSInPreMain.SetService(G_objService)
            If (oWMSInPreMain.LoadFromDB(oWMSInPreItem.InPreMainID) = True) Then
                ' A notice with a positive InMainID has been received, and the item becomes
                ' read-only.
                If (oWMSInPreMain.InMainID > 0) Then
                    Call PageLockForm()
                End If
            End If
        End If

    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
        lOK = 1
    End Sub
    Private Function DoSave() As Boolean

        If (m_lKeyID > 0) Then
            ' The item is reloaded before the form values are copied so that fields the form does
            ' not show keep their stored values.
            If (oWMSInPreItem.LoadFromDB(m_lKeyID) = True) Then
                Call SaveToObj()
                If (oWMSInPreItem.SaveToDB() = True) Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATUS_READY
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSInPreItem.ObjStatus) & "Save Data Error!" & oWMSInPreItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oWMSInPreItem.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' The parent ids are read again from the query string, and an id is set on the object
            ' only when it is positive, so a new item without a notice keeps the object's own
            ' default.
            lPreMainID = G_objService.SB_MyVal(Request.Item("MyID"))
            If (lPreMainID > 0) Then
                oWMSInPreItem.InPreMainID = lPreMainID
            Else
                lPreMainID = -1
            End If

            lOrderBillID = G_objService.SB_MyVal(Request.Item("OrderBillID"))
            If (lOrderBillID > 0) Then
                oWMSInPreItem.OrderBillID = lOrderBillID
            Else
                lOrderBillID = -1
            End If
            Call SaveToObj()
            If (oWMSInPreItem.SaveToDB() = True) Then
            Else
                m_strErrorMsg = "Save Data Error!" & oWMSInPreItem.ErrorMessage
            End If
        End If

    End Function
    ''' <summary>
    ''' Copies every stored field into its control; the goods number goes to both the picker and its
    ''' text box.
    ''' </summary>
    Private Sub ShowFrObj()
        'get Data from object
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
        nmInPrePackageQty.Value = oWMSInPreItem.InPrePackageQty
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
        dtExpiryDate.Value = oWMSInPreItem.ExpiryDate
        mtBomID.Value = oWMSInPreItem.BomID
        txtInPreItemMatch1No.Value = oWMSInPreItem.InPreItemMatch1No
        txtInPreItemMatch2No.Value = oWMSInPreItem.InPreItemMatch2No
        txtInPreItemMatch3No.Value = oWMSInPreItem.InPreItemMatch3No

    End Sub
    Private Sub SaveToObj()


        ' The goods number comes from the picker, not from the text box.
        oWMSInPreItem.InPreItemCargoNo = mtInPreItemCargoNo.Value
        ' Single quotes are doubled before the number is placed in the SQL string, so a number
        ' such as A'1 is sent as A''1.
        Dim Mt As ADODB.Recordset = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(mtInPreItemCargoNo.Value, "'", "''") & "' ", False)
        ' The goods name is taken from the material row's MaterialNameC when a row exists and is
        ' never typed on the form.
        If Not Mt.EOF Then oWMSInPreItem.InPreItemCargoName = G_objService.SB_MyTrim ( Mt.Fields("MaterialNameC").Value )
        oWMSInPreItem.InPreItemColor = txtInPreItemColor.Value
        oWMSInPreItem.InPreItemCode = txtInPreItemCode.Value
        oWMSInPreItem.InPreItemCargoModel = txtInPreItemCargoModel.Value
        oWMSInPreItem.InPreItemPri = nmInPreItemPri.Value
        oWMSInPreItem.InPreItemAmount = nmInPreItemAmount.Value
        oWMSInPreItem.InPreItemNote = txtInPreItemNote.Value
        oWMSInPreItem.InPreItemLength = nmInPreItemLength.Value
        oWMSInPreItem.InPreItemWidth = nmInPreItemWidth.Value
        oWMSInPreItem.InPreItemHeight = nmInPreItemHeight.Value
        oWMSInPreItem.InPreItemVolumn = nmInPreItemVolumn.Value
        oWMSInPreItem.InPreItemWeight = nmInPreItemWeight.Value
        oWMSInPreItem.InPreItemTolWt = nmInPreItemTolWt.Value
        oWMSInPreItem.InPreItemTolVol = nmInPreItemTolVol.Value
        oWMSInPreItem.InPrePackageQty = nmInPrePackageQty.Value
        oWMSInPreItem.InPreItemQty = nmInPreItemQty.Value
        oWMSInPreItem.InPreItemHSCode = txtInPreItemHSCode.Value
        oWMSInPreItem.LocationNote = txtLocationNote.Value
        oWMSInPreItem.InPreQtyPerPackage = nmInPreQtyPrePackage.Value
        oWMSInPreItem.InPreItemNetWt = nmInPreItemNetWt.Value
        oWMSInPreItem.InPreItemCodeNo = txtInPreItemCodeNo.Value
        oWMSInPreItem.InPreItemStyleNo = txtInPreItemStyleNo.Value
        oWMSInPreItem.ProductionDate = dtProductionDate.Value
        oWMSInPreItem.InPreItemStatus = ctInPreItemStatus.Value
        oWMSInPreItem.InPrePCSPerPallet = nmInPrePCSPerPallet.Value
        oWMSInPreItem.PackageName = txtPackageName.Value
        oWMSInPreItem.ExpiryDate = dtExpiryDate.Value
        ' The BOM picker value is converted to a number with SB_MyVal before it is stored.
        oWMSInPreItem.BomID = G_objService.SB_MyVal(mtBomID.Value)
        oWMSInPreItem.InPreItemMatch1No = txtInPreItemMatch1No.Value
        oWMSInPreItem.InPreItemMatch2No = txtInPreItemMatch2No.Value
        oWMSInPreItem.InPreItemMatch3No = txtInPreItemMatch3No.Value

    End Sub
    Private Sub PrvCheck()
        ' The object check and the form check both use privilege 7500101.
        Call PageChkPrvObject(7500101, oWMSInPreItem)
        Call PageChkPrvForm(7500101)
    End Sub
    Private Sub BtnNew_ServerClick(sender As Object, e As System.EventArgs) Handles BtnNew.ServerClick
        ' Carries the current parent ids into the next blank item; with notice 12 and no order
        ' bill the query becomes "MyID=12&OrderBillID=-1", which Page_Load reads back.
        Call PageAfterSaveInit(-1, "MyID=" & lPreMainID & "&OrderBillID=" & lOrderBillID, 1)
    End Sub
End Class
