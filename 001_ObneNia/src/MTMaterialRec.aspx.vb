Imports System.Web.UI

Partial Public Class MTMaterialRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Package record paired with oMTMaterial through its WMSPackageID. Page_Load hands both
    ''' objects the page service on every request, before any load or save in this class runs.
    ''' </summary>
    Public oWMSMTPackage As New Fennoza.AWWMSMain.WMSMTPackage
    Public oMTMaterial As New Fennoza.AWWMSMain.MTMaterial
    ''' <summary>
    ''' Read again from the MainKey request value on every request, postbacks included, so the save
    ''' handler sees it too. An empty key means a new goods record in both Page_Load and
    ''' BtnSave_ServerClick.
    ''' </summary>
    Public strKey As String

    ''' <summary>
    ''' Becomes 1 only when a new record is prepared on the first request. In every other case it
    ''' stays -1.
    ''' </summary>
    Public lOK As Integer = -1

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        oMTMaterial.SetService(G_objService)
        oWMSMTPackage.SetService(G_objService)
        strKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Me.IsPostBack = False Then
            If strKey.Length > 0 Then
                ' The package is loaded by the WMSPackageID the goods record holds. ShowFrObj runs
                ' when the goods load succeeds and the record has no package or its package loads.
                ' When only the package load fails, the controls stay unfilled and m_strErrorMsg is
                ' not set.
                If oMTMaterial.LoadFromDB(strKey) Then
                    If oMTMaterial.WMSPackageID <= 0 OrElse oWMSMTPackage.LoadFromDB(oMTMaterial.WMSPackageID) Then
                        ShowFrObj()
                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" + oMTMaterial.ErrorMessage

                    Response.Write(oMTMaterial.ErrorMessage)
                End If
            Else
                ' ShowFrObj runs on freshly created objects first, and the new-record defaults are
                ' written after it. If the order were reversed, the object's initial values would
                ' overwrite those defaults.
                ShowFrObj()
                ' The new MaterialNo comes from SB_GetNextIndex over MTMaterial.MaterialNo, with
                ' "000001" passed as its last argument.
                txtMaterialNo.Value = G_objService.SB_GetNextIndex("MTMaterial", "MaterialNo", "", "000001")


                ctTolWtType.Value = 0
                nmWTCount.Value = 1
                mtPackageStyle.Value = "KG"
                txtSBUName.Value = "包"
                nmMinCount.Value = 25
                lOK = 1
            End If
        Else
            If strKey.Length > 0 Then
                oMTMaterial.LoadFromDB(strKey)
            End If
        End If
        ' This runs on every request, postbacks included, so the barcode of an existing record
        ' can't be edited. ShowFrObj also locks it on first load whenever it holds a value.
        If strKey.Length > 0 Then '主键不可修改
            txtMaterialBarCode.Locked = True
        End If

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Key-ups in the three dimension boxes and a change of ctTolWtType call the client
        ' functions OnCheckAmount and DoOnChange in the page script.
        nmWidCount.AttEvents = "onkeyup|OnCheckAmount()"
        nmHeiCount.AttEvents = "onkeyup|OnCheckAmount()"
        nmLenCount.AttEvents = "onkeyup|OnCheckAmount()"
        ctTolWtType.AttEvents = "onchange|DoOnChange()"
        m_lInputChkIdx = 50017
        CtlTabExt1.FormPageIndex = 3002
        ' oMTMaterial is loaded on every request with a key. For new records TabPara 1 to 3 get
        ' the values of an unloaded object. Page_Load also runs before the click handler, so
        ' TabPara never reflects a save made in the same request.
        CtlTabExt1.TabPara(0) = strKey
        CtlTabExt1.TabPara(1) = oMTMaterial.MaterialNo
        CtlTabExt1.TabPara(2) = oMTMaterial.CargoStyleNo
        CtlTabExt1.TabPara(3) = oMTMaterial.CargoCodeNo
        ' Privilege locks are applied last, after all other control setup.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The stored record is reloaded before the form values are laid over it, so fields that
        ' are not on the form keep their database values.
        If strKey.Length > 0 Then '保存已存在的商品记录
            If oMTMaterial.LoadFromDB(strKey) Then
                oWMSMTPackage.WMSPackageID = oMTMaterial.WMSPackageID
                If oMTMaterial.WMSPackageID <= 0 OrElse oWMSMTPackage.LoadFromDB(oMTMaterial.WMSPackageID) Then
                    ' When a package id is set and its load fails, SaveToObj is skipped, yet both
                    ' SaveToDB calls below still run on the reloaded objects.
                    SaveToObj()
                End If
                ' The non-short-circuit And makes both saves run even when the first one fails; a
                ' record without a package saves no package. The error text reports only
                ' oMTMaterial's state.
                If oMTMaterial.SaveToDB() And (oMTMaterial.WMSPackageID <= 0 OrElse oWMSMTPackage.SaveToDB()) Then  ' 保存如果成功，改变页面ObjectStatus
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Modified
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oMTMaterial.ObjStatus) & "Save Data Error!" & oMTMaterial.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oMTMaterial.ErrorMessage & "Key=" & strKey

            End If
        Else
            ' The form values are copied first, so MaterialBarCode holds the typed barcode for the
            ' duplicate check. Example: if a row with barcode "A1" exists, GetBizType returns
            ' "A1", its length is 2, the alert is written and nothing is saved.
            SaveToObj()
            If GetBizType(oMTMaterial.MaterialBarCode).Length > 0 Then
                Response.Write("<script>alert('" & "该商品条形码已存在" & "')</script>")
                Exit Sub
            End If
            ' The first save creates the goods row. It is then reloaded by MaterialNo so the
            ' WMSPackageID stored with it is available, and the form is applied and saved again
            ' together with the package.
            If oMTMaterial.SaveToDB() Then  ' 保存如果成功，改变页面ObjectStatus

                If oMTMaterial.LoadFromDB(oMTMaterial.MaterialNo) Then
                    oWMSMTPackage.WMSPackageID = oMTMaterial.WMSPackageID
                    If oWMSMTPackage.LoadFromDB(oMTMaterial.WMSPackageID) Then
                        SaveToObj()
                    End If
                    If oMTMaterial.SaveToDB() And oWMSMTPackage.SaveToDB() Then  ' 保存如果成功，改变页面ObjectStatus
                        Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Modified
                    Else
                        m_strErrorMsg = "objStatus=" & Convert.ToString(oMTMaterial.ObjStatus) & "Save Data Error!" & oMTMaterial.ErrorMessage
                    End If
                Else
                    ' strKey is empty on this path, so the message ends with "Key=" and nothing
                    ' after it.
                    m_strErrorMsg = "Save Data But Load Error!" & oMTMaterial.ErrorMessage & "Key=" & strKey

                End If
                ' This is reached whenever the first save succeeded, even if the reload or second
                ' save set an error above.
                PageAfterSaveInit(oMTMaterial.MaterialNo, "", 0)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies oMTMaterial to the controls, and oWMSMTPackage too when the record has a package.
    ''' MaterialNo and the barcode are locked once they hold a value.
    ''' </summary>
    Private Sub ShowFrObj()

        txtMaterialNo.Value = oMTMaterial.MaterialNo
        If txtMaterialNo.Value <> "" Then txtMaterialNo.Locked = True
        txtMaterialNameC.Value = oMTMaterial.MaterialNameC
        txtMaterialNameE.Value = oMTMaterial.MaterialNameE
        txtRemberCode.Value = oMTMaterial.RemberCode

        ctUnitType.Value = oMTMaterial.UnitType
        nmUnitPrice.Value = oMTMaterial.UnitPrice
        txtStyleName.Value = oMTMaterial.StyleName
        ctValidFlag.Value = oMTMaterial.ValidFlag
        txtNote.Value = oMTMaterial.Note
        txtStandarCode.Value = oMTMaterial.StandarCode
        txtBuyerCode.Value = oMTMaterial.BuyerCode
        txtVendorCode.Value = oMTMaterial.VendorCode
        txtTraderCode.Value = oMTMaterial.TraderCode
        nmAlertMax.Value = oMTMaterial.AlertMax
        nmAlertMin.Value = oMTMaterial.AlertMin
        txtMaterialBarCode.Value = oMTMaterial.MaterialBarCode
        If txtMaterialBarCode.Value <> "" Then txtMaterialBarCode.Locked = True
        txtLableName.Value = oMTMaterial.LableName
        chMaterialType.Value = oMTMaterial.MaterialType
        nmKeepDay.Value = oMTMaterial.KeepDay
        nmKeepTempliture.Value = oMTMaterial.KeepTempliture
        ctMixPackageType.Value = oMTMaterial.MixPackageType
        mtCustomerNo.Value = oMTMaterial.CustomerNo
        txtCargoCodeNo.Value = oMTMaterial.CargoCodeNo
        txtCargoStyleNo.Value = oMTMaterial.CargoStyleNo
        nmPCSPerPallet.Value = oMTMaterial.PCSPerPallet
        nmPriceBuy.Value = oMTMaterial.PriceBuy
        nmPriceSale.Value = oMTMaterial.PriceSale
        ctSubLevel.Value = oMTMaterial.SubLevel
        nmOrderIndex.Value = oMTMaterial.OrderIndex

        ctTolWtType.Value = oMTMaterial.TolWtType
        ctMixPkgFlag.Value = oMTMaterial.MixPkgFlag
        ctSeriBarCodeFlag.Value = oMTMaterial.SeriBarCodeFlag
        ctCustomType.Value = oMTMaterial.CustomType
        txtMatLocationNo.Value = oMTMaterial.MatLocationNo
        txtBUName.Value = oMTMaterial.BUName
        txtSBUName.Value = oMTMaterial.SBUName
        mtSectionNo.Value = oMTMaterial.SectionNo
        nmDensity.Value = oMTMaterial.Density
        txtCASCode.Value = oMTMaterial.CASCode
        ctBizType.Value = oMTMaterial.BizType
        ctRiskManagement.Value = oMTMaterial.RiskManagement
        txtTranceCondition.Value = oMTMaterial.TranceCondition
        ctDangerDocIndex.Value = oMTMaterial.DangerDocIndex
        txtUNNO.Value = oMTMaterial.UNCode
        txtMatHSCode.Value = oMTMaterial.MatHSCode
        mtMatCountryNo.Value = oMTMaterial.MatCountryNo
        nmAlertPickMax.Value = oMTMaterial.AlertPickMax
        nmAlertPickMin.Value = oMTMaterial.AlertPickMin
        mtFatherNo.Value = oMTMaterial.FatherNo
        txtCargoDesc.Value = oMTMaterial.CargoDesc

        ' With no package id, the package controls keep whatever Page_Load set. With an id, the
        ' package's ValidFlag replaces the goods record's value already shown in ctValidFlag.
        If oMTMaterial.WMSPackageID > 0 Then
            mtPackageStyle.Value = oWMSMTPackage.PackageStyle
            mtMaterialNo.Value = oWMSMTPackage.MaterialNo
            txtPackageNameC.Value = oWMSMTPackage.PackageNameC
            txtPackageNameE.Value = oWMSMTPackage.PackageNameE
            ctValidFlag.Value = oWMSMTPackage.ValidFlag
            ctWholeFlag.Value = oWMSMTPackage.WholeFlag
            nmMinCount.Value = oWMSMTPackage.MinCount
            nmPalletCount.Value = oWMSMTPackage.PalletCount
            nmWTCount.Value = oWMSMTPackage.WTCount
            nmWidCount.Value = oWMSMTPackage.WidCount
            nmHeiCount.Value = oWMSMTPackage.HeiCount
            nmLenCount.Value = oWMSMTPackage.LenCount
            txtPackageColor.Value = oWMSMTPackage.PackageColor
            ctPickFlag.Value = oWMSMTPackage.PickFlag
            nmUnitPrice1.Value = oWMSMTPackage.UnitPrice
            nmVOLCount.Value = oWMSMTPackage.VOLCount
            nmNetWTCount.Value = oWMSMTPackage.NetWTCount
        End If

    End Sub
    ''' <summary>
    ''' This is the reverse of ShowFrObj. It must run after the objects are loaded, because it
    ''' overwrites only the fields the form carries. The package takes its MaterialNo from the goods
    ''' record, and RemberCode, ValidFlag, Note and StandarCode are written into both objects from
    ''' the same controls.
    ''' </summary>
    Private Sub SaveToObj()
        oMTMaterial.MaterialNo = txtMaterialNo.Value
        oMTMaterial.MaterialNameC = txtMaterialNameC.Value
        oMTMaterial.MaterialNameE = txtMaterialNameE.Value
        oMTMaterial.RemberCode = txtRemberCode.Value
        oMTMaterial.UnitType = ctUnitType.Value
        oMTMaterial.UnitPrice = nmUnitPrice.Value
        oMTMaterial.StyleName = txtStyleName.Value
        oMTMaterial.ValidFlag = ctValidFlag.Value
        oMTMaterial.Note = txtNote.Value
        oMTMaterial.StandarCode = txtStandarCode.Value
        oMTMaterial.BuyerCode = txtBuyerCode.Value
        oMTMaterial.VendorCode = txtVendorCode.Value
        oMTMaterial.TraderCode = txtTraderCode.Value
        oMTMaterial.AlertMax = nmAlertMax.Value
        oMTMaterial.AlertMin = nmAlertMin.Value
        oMTMaterial.MaterialBarCode = txtMaterialBarCode.Value
        oMTMaterial.LableName = txtLableName.Value
        oMTMaterial.MaterialType = chMaterialType.Value
        oMTMaterial.KeepDay = nmKeepDay.Value
        ' CInt rounds a fractional value to the nearest integer, with halves going to even, so 2.5
        ' becomes 2 and 3.5 becomes 4.
        oMTMaterial.KeepTempliture = CInt(nmKeepTempliture.Value)
        oMTMaterial.MixPackageType = ctMixPackageType.Value
        oMTMaterial.CustomerNo = mtCustomerNo.Value
        oMTMaterial.CargoCodeNo = txtCargoCodeNo.Value
        oMTMaterial.CargoStyleNo = txtCargoStyleNo.Value
        oMTMaterial.PCSPerPallet = nmPCSPerPallet.Value
        oMTMaterial.PriceBuy = nmPriceBuy.Value
        oMTMaterial.PriceSale = nmPriceSale.Value
        oMTMaterial.SubLevel = ctSubLevel.Value
        oMTMaterial.OrderIndex = nmOrderIndex.Value
        oMTMaterial.TolWtType = ctTolWtType.Value
        oMTMaterial.MixPkgFlag = ctMixPkgFlag.Value
        oMTMaterial.SeriBarCodeFlag = ctSeriBarCodeFlag.Value
        oMTMaterial.CustomType = ctCustomType.Value
        oMTMaterial.BUName = txtBUName.Value
        oMTMaterial.SBUName = txtSBUName.Value
        oMTMaterial.SectionNo = mtSectionNo.Value
        oMTMaterial.Density = nmDensity.Value
        oMTMaterial.CASCode = txtCASCode.Value
        oMTMaterial.BizType = ctBizType.Value
        oMTMaterial.RiskManagement = ctRiskManagement.Value
        oMTMaterial.TranceCondition = txtTranceCondition.Value
        oMTMaterial.DangerDocIndex = ctDangerDocIndex.Value
        oMTMaterial.UNCode = txtUNNO.Value
        oMTMaterial.MatHSCode = txtMatHSCode.Value
        oMTMaterial.MatLocationNo = txtMatLocationNo.Value
        oMTMaterial.AlertPickMax = nmAlertPickMax.Value
        oMTMaterial.AlertPickMin = nmAlertPickMin.Value
        oMTMaterial.FatherNo = mtFatherNo.Value
        oMTMaterial.MatCountryNo = mtMatCountryNo.Value
        oWMSMTPackage.PackageStyle = mtPackageStyle.Value
        oWMSMTPackage.MaterialNo = oMTMaterial.MaterialNo
        oWMSMTPackage.PackageNameC = txtPackageNameC.Value
        oWMSMTPackage.PackageNameE = txtPackageNameE.Value
        oWMSMTPackage.RemberCode = txtRemberCode.Value
        oWMSMTPackage.ValidFlag = ctValidFlag.Value
        oWMSMTPackage.Note = txtNote.Value
        oWMSMTPackage.StandarCode = txtStandarCode.Value
        oWMSMTPackage.WholeFlag = ctWholeFlag.Value
        oWMSMTPackage.MinCount = nmMinCount.Value
        oWMSMTPackage.PalletCount = nmPalletCount.Value
        oWMSMTPackage.WTCount = nmWTCount.Value
        oWMSMTPackage.WidCount = nmWidCount.Value
        oWMSMTPackage.HeiCount = nmHeiCount.Value
        oWMSMTPackage.LenCount = nmLenCount.Value
        oWMSMTPackage.PackageColor = txtPackageColor.Value
        oWMSMTPackage.PickFlag = ctPickFlag.Value
        oWMSMTPackage.UnitPrice = nmUnitPrice.Value
        oWMSMTPackage.VOLCount = nmVOLCount.Value
        oWMSMTPackage.NetWTCount = nmNetWTCount.Value
        ' This second assignment wins, so the package UnitPrice always ends equal to the value
        ' in nmUnitPrice1, the control ShowFrObj fills from the package.
        oWMSMTPackage.UnitPrice = nmUnitPrice1.Value
        oMTMaterial.CargoDesc = txtCargoDesc.Value

    End Sub

    Private Sub PrvCheck()

        ' Object and form privilege checks run first, and then the goods-type check list gets the
        ' items this user may not pick.
        PageChkPrvObject(0, oMTMaterial)
        PageChkPrvForm(0)
        '根据权限将收费对象不可用
        chMaterialType.LockItems = GetObjTypeLockItem(G_objService.LG_GetParaInt(1503))
    End Sub

    ''' <summary>
    ''' Builds a comma list of zero-based positions in constant group 49 whose type bit is clear in
    ''' lObjPrv. Example: list "0,1,3" and lObjPrv 3 (binary 011). Types 0 and 1 test bits 1 and 2,
    ''' which are set. Type 3 tests 8, and 3 And 8 is 0, so the result is "2".
    ''' </summary>
    Private Function GetObjTypeLockItem(ByVal lObjPrv As Integer) As String
        Dim strList, strLockItem As String
        Dim lType, lIndex As Integer
        strList = G_objService.DB_ConstGetAll(False, 49)

        strLockItem = ""
        ' The items are counted and fetched from 1, so lIndex - 1 converts to the zero-based
        ' position LockItems receives.
        For lIndex = 1 To G_objService.SB_SeperateGetCount(strList, ",")
            lType = CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strList, lIndex, ",")))
            ' 2 ^ lType is a Double, which VB converts to an integer before the bitwise And.
            If (lObjPrv And 2 ^ lType) = 0 Then
                strLockItem = strLockItem + (lIndex - 1).ToString + ","
            End If
        Next
        ' Removes the trailing comma. When every type bit is set, the result stays an empty
        ' string, and no item is locked.
        If strLockItem.Length > 0 Then
            strLockItem = Left(strLockItem, strLockItem.Length - 1)
        End If
        GetObjTypeLockItem = strLockItem
    End Function
    ''' <summary>
    ''' Serves as an existence test: it returns the first matching barcode, or "" when no MTMaterial
    ''' row has this barcode.
    ''' </summary>
    Public Function GetBizType(ByVal strMaterialBarCode As String) As String
        Dim strSQL As String
        Dim strBizType As String = ""
        Dim rsData As ADODB.Recordset
        ' Single quotes are doubled, so a quote inside the barcode stays within the SQL string
        ' literal.
        strSQL = " select MaterialBarCode " & _
                 " from MTMaterial" & _
                 " where  MaterialBarCode='" & Replace(strMaterialBarCode, "'", "''") & "'"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF <> True Then
            strBizType = CStr(rsData.Fields(0).Value)

        End If
        GetBizType = strBizType
    End Function
End Class
