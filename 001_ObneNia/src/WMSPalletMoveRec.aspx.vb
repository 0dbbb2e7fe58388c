Imports CalvoBex.SysConst
Imports Fennoza.AWWMSMain

''' <summary>
''' Web page that moves one pallet detail line to a target storage location. Page_Load reads the
''' query string and prefills the form. BtnSave triggers DoSave, which validates the input and then
''' calls MoveLocation. MoveLocation calls ChangeInItemStatus to split the inventory line before it
''' moves pallets, barcode rows and location records.
''' </summary>
Public Class WMSPalletMoveRec
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub
    Private designerPlaceholderDeclaration As System.Object
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

#End Region


    ''' <summary>
    ''' Loaded in Page_Load only to show the origin location; MoveLocation reloads its own copies by
    ''' ID.
    ''' </summary>
    Public oPallet As New WMSPallet
    ''' <summary>
    ''' Used only to prefill the PCS box; MoveLocation declares its own local oPalletDtl that
    ''' shadows this field.
    ''' </summary>
    Public oPalletDtl As New WMSPalletDtl
    Public oInmain As New WMSInMain
    ''' <summary>
    ''' Loaded in DoSave so that a save is refused when the typed target location number has no
    ''' MTLocation row.
    ''' </summary>
    Public oMTLocation As New MTLocation

    ''' <summary>
    ''' Read from the query string on every request, postbacks included, because page fields do not
    ''' survive between requests and DoSave needs it.
    ''' </summary>
    Public lPalletDtlID As Integer = Nothing
    ''' <summary>
    ''' Taken from the "Type" query value. It chooses the target-location filter in Page_Load and is
    ''' passed on to MoveLocation and ChangeInItemStatus as the status to switch from.
    ''' </summary>
    Public lLocationStatus As Integer = Nothing

    ''' <summary>
    ''' Set by DoSave from the result of MoveLocation.
    ''' </summary>
    Public bSaveOK As Boolean = False

    ''' <summary>
    ''' These lookup controls are declared here rather than in the designer partial class, so the
    ''' markup must contain controls with matching IDs.
    ''' </summary>
    Protected WithEvents mtFromWareHouseNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtToWareHouseNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtFromLocationNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents mtToLocationNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents BtnBack As System.Web.UI.HtmlControls.HtmlInputButton

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lID As Integer

        ' Both IDs are parsed on every request through SB_MyVal, so a missing or non-numeric value
        ' reaches CInt in whatever form SB_MyVal returns it.
        lLocationStatus = CInt(G_objService.SB_MyVal(Request("Type")))
        lPalletDtlID = CInt(G_objService.SB_MyVal(Request("PalletDtlID")))
        oPallet.SetService(G_objService)
        oPalletDtl.SetService(G_objService)
        oInmain.SetService(G_objService)
        oMTLocation.SetService(G_objService)

        ' The form is filled only on the first request, so a postback keeps the values the user
        ' has edited.
        If IsPostBack = False Then
            '载入窗体
            lID = CInt(G_objService.SB_MyVal(Request("PalletID")))
            ' A PalletID of zero or less is stored as -1, and the loading step below is skipped,
            ' leaving the form empty.
            If lID > 0 Then
                ViewState("VS_IDKey") = lID
            Else
                ViewState("VS_IDKey") = -1
            End If

            If lID > 0 Then
                ' The pallet's current location is shown as the origin; the detail line supplies
                ' the default quantity.
                If oPallet.LoadFromDB(lID) Then
                    mtFromLocationNo.Value = oPallet.LocationNo
                    If oPalletDtl.LoadFromDB(lPalletDtlID) = True Then
                        ' The default quantity is what is still on the detail line, for example 50
                        ' put in minus 12 already out gives 38.
                        nmPalletPCS.Value = oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty
                    End If
                Else
                    ' A failed pallet load writes the message straight into the response and also
                    ' keeps it in m_strErrorMsg.
                    m_strErrorMsg = "Load Data Error!" & oPallet.ErrorMessage
                    Response.Write(oPallet.ErrorMessage)
                End If
            End If
        Else

        End If

        ' AttSQL starts with "and", so it is appended to the lookup's own WHERE clause. Type 1
        ' limits targets to LocationClass 10 and Type 5 to every other class, both within the
        ' warehouse held in parameter 110. Other Type values leave the filter unchanged.
        If lLocationStatus = 1 Then
            mtToLocationNo.AttSQL = "   and LocationClass=10  and WareHouseNo='" & G_objService.LG_GetParaStr(110) & "'"

        ElseIf lLocationStatus = 5 Then
            mtToLocationNo.AttSQL = "  and LocationClass<>10   and WareHouseNo='" & G_objService.LG_GetParaStr(110) & "'"
        End If

        ' Button caption and tooltip come from field-caption IDs, so the text follows the caption
        ' table rather than the markup.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Add("title", G_objService.DB_GetFieldCaption(7004009))
        PrvCheck()

    End Sub

    ''' <summary>
    ''' The save handler ignores DoSave's result; errors reach the user only through m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' An empty target stops the save before any barcode is checked.
        If mtToLocationNo.Value = "" Then

            m_strErrorMsg = "目标库位为空，不可移位"
            Exit Function
        End If

        ' An unknown target location ends the save without setting an error message.
        If oMTLocation.LoadFromDB(mtToLocationNo.Value) = False Then
            Exit Function
        End If
        oPallet.SetService(G_objService)
        Dim BarCode As String = ""
        Dim BarCodes As String = ""
        Dim i As Integer = 0
        Dim DtlBarCodes As String = ""

        '判断是否存在条形码
        BarCodes = Replace(txtDtlBarCode.Value, vbCrLf, ",")
        ' Blank items, such as those produced by a trailing newline, are skipped, so they neither
        ' fail the check nor count toward the total.
        For i = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(BarCodes), ",")
            BarCode = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(BarCodes), i, ","))
            If BarCode <> "" Then
                Dim rs As ADODB.Recordset
                ' Every barcode must already exist in WMSInItemDtl; quotes are doubled for the SQL
                ' literal. The first unknown barcode aborts the whole save, so nothing is moved.
                rs = G_objService.DB_ExecSelectSQL("Select DtlBarCode From WMSInItemDtl Where DtlBarCode='" & Replace(BarCode, "'", "''") & "'")
                If rs.EOF = True Then
                    m_strErrorMsg = "不存在条形码:" & BarCode
                    Exit Function
                Else
                    ' Builds the list of validated barcodes. A barcode scanned twice is kept
                    ' twice, so it counts twice in the check below.
                    If DtlBarCodes = "" Then
                        DtlBarCodes = BarCode
                    Else
                        DtlBarCodes = DtlBarCodes & "," & BarCode
                    End If
                End If
            End If
        Next

        ' The count must equal PCS only when at least one barcode was given; with none, the move
        ' uses PCS alone. For example, PCS 3 with barcodes A and B fails with the mismatch
        ' message.
        If G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(DtlBarCodes), ",") <> 0 Then
            If G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(DtlBarCodes), ",") <> nmPalletPCS.Value Then
                m_strErrorMsg = "PCS与条形码个数不一致！"
                Exit Function
            End If
        End If

        If oPalletDtl.LoadFromDB(lPalletDtlID) = True Then
            If nmPalletPCS.Value > oPalletDtl.PalletInCount Then
                m_strErrorMsg = "PCS大于托盘明细数量！"
                Exit Function
            End If
        End If

        ' strBoolean is True here, so the barcode rows are re-pointed to their new pallet records.
        bSaveOK = MoveLocation(lPalletDtlID, mtToLocationNo.Value, lLocationStatus, nmPalletPCS.Value, DtlBarCodes, True)
        If bSaveOK = False Then

        End If
    End Function
    Private Sub PrvCheck()

    End Sub
    ''' <summary>
    ''' Has four paths: the target is empty or already holds a pallet, and the whole detail quantity
    ''' moves or only part of it. Each path first calls ChangeInItemStatus, so the moved quantity
    ''' gets its own inventory line ID.
    ''' </summary>
    Function MoveLocation(ByVal lPalletDtlID As Integer, ByVal strToLocation As String, ByVal lLocationStatus As String, ByVal lQty As Integer, ByVal strBarCodes As String, Optional ByVal strBoolean As Boolean = True) As Boolean
        MoveLocation = False


        ' A fresh local instance is read from the database by ID, independent of the page field
        ' with the same name.
        Dim oPalletDtl As New WMSPalletDtl
        oPalletDtl.SetService(G_objService)

        If oPalletDtl.LoadFromDB(lPalletDtlID) = False Then
            Exit Function
        Else
            Dim oOtPallet As New WMSPallet
            oOtPallet.SetService(G_objService)
            ' The source pallet is found through the detail line; its location is the origin of
            ' the move.
            If oOtPallet.LoadFromDB(oPalletDtl.PalletID) = False Then
                Exit Function
            End If
            ' The origin is captured before any update, because the location swap later copies
            ' LCStatus from this location.
            Dim FromLocation As String = oOtPallet.LocationNo

            Dim oInItem As New WMSInItem
            oInItem.SetService(G_objService)
            Dim lInItemID As Integer = 0


            Dim ToLocation As New MTLocation
            ToLocation.SetService(G_objService)
            Dim oNewPallet As New WMSPallet
            Dim oNewPalletDtl As New WMSPalletDtl

            oNewPallet.SetService(G_objService)
            oNewPalletDtl.SetService(G_objService)
            ' If the target location cannot be loaded, the method ends with nothing changed.
            If ToLocation.LoadFromDB(strToLocation) Then
                ' A PalletID below 1 means no pallet sits on the target, so a new pallet is
                ' created there. Otherwise the stock joins the pallet that is already there.
                If ToLocation.PalletID < 1 Then
                    '空库位，第一次移位

                    If oOtPallet.ClearFlag = 1 Then '整批移位
                        ' Work happens only when the source pallet's ClearFlag is 1. The inventory
                        ' line is split or switched first, so the new pallet detail can point at
                        ' the returned line ID.
                        lInItemID = ChangeInItemStatus(oPalletDtl.InItemID, lLocationStatus, lQty)
                        oNewPallet.SetService(G_objService)
                        ' The new pallet is reset, then takes the source's InMainID and the target
                        ' location. The person number comes from parameter 101 and both dates are
                        ' set to now.
                        oNewPallet.ClearData(False)
                        oNewPallet.InMainID = oOtPallet.InMainID
                        oNewPallet.UseCount = 1
                        oNewPallet.AddType = 0
                        oNewPallet.PalletCargoNos = oOtPallet.PalletCargoNos
                        oNewPallet.PalletCargoNames = oOtPallet.PalletCargoNames
                        oNewPallet.LocationNo = strToLocation
                        oNewPallet.ClearFlag = 1
                        oNewPallet.ClearDate = Now()
                        oNewPallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                        oNewPallet.MakingDate = Now()
                        oNewPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)

                        ' Partial move. The source detail keeps the remainder and a new detail
                        ' holds lQty; for example, 40 on the detail and 15 moved leaves 25 on the
                        ' source and 15 on the new detail.
                        If oPalletDtl.PalletInCount <> lQty Then

                            oPalletDtl.PalletInCount = oPalletDtl.PalletInCount - lQty
                            ' The reduced source detail is saved before the new pallet exists, and
                            ' its result is not checked.
                            oPalletDtl.SaveToDB()
                            ' The new detail is created only after the new pallet is saved,
                            ' because it needs that pallet's PalletID.
                            If oNewPallet.SaveToDB() Then
                                G_objService.DB_ExecUpdateSQL("update MTLocation set PrePalletID=PalletID " & " where LocationNo='" & Replace(strToLocation, "'", "''") & "'")
                                G_objService.DB_ExecUpdateSQL("update MTLocation set LCStatus=(select LCStatus from MTLocation where LocationNo='" & Replace(FromLocation, "'", "''") & "'),PalletID='" & oNewPallet.PalletID & "' where LocationNo='" & Replace(strToLocation, "'", "''") & "'")
                                oNewPalletDtl.SetService(G_objService)
                                oNewPalletDtl.ClearData(False)
                                oNewPalletDtl.InItemID = lInItemID
                                oNewPalletDtl.PalletID = oNewPallet.PalletID
                                oNewPalletDtl.PalletInCount = lQty
                                If oNewPalletDtl.SaveToDB() Then
                                    MoveLocation = True
                                    If strBoolean = True Then

                                        Dim BarCode As String = ""
                                        For i As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(strBarCodes), ",")
                                            BarCode = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(strBarCodes), i, ","))
                                            If BarCode <> "" Then
                                                ' Each listed barcode row is re-pointed to the new
                                                ' InMainID, inventory line, pallet and detail.
                                                G_objService.DB_ExecSelectSQL("update WMSInItemDtl set InMainID='" & oNewPallet.InMainID & "',InItemID='" & lInItemID & "',PalletID='" & oNewPallet.PalletID & "',PalletDtlID='" & oNewPalletDtl.PalletDtlID & "'   Where DtlBarCode='" & Replace(BarCode, "'", "''") & "'")
                                            End If
                                        Next
                                    End If
                                End If
                            End If


                        Else
                            ' Whole move. The existing detail row is reassigned to the new pallet
                            ' instead of a new row being created, so its PalletDtlID stays the
                            ' same for the barcode rows.
                            If oPalletDtl.PalletInCount = lQty Then

                                If oNewPallet.SaveToDB() Then
                                    oPalletDtl.InItemID = lInItemID
                                    oPalletDtl.PalletID = oNewPallet.PalletID
                                    oPalletDtl.PalletInCount = lQty
                                    If oPalletDtl.SaveToDB() Then
                                        MoveLocation = True
                                        If strBoolean = True Then
                                            Dim BarCode As String = ""

                                            For i As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(strBarCodes), ",")

                                                BarCode = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(strBarCodes), i, ","))
                                                If BarCode <> "" Then
                                                    G_objService.DB_ExecSelectSQL("update WMSInItemDtl set InMainID='" & oNewPallet.InMainID & "',InItemID='" & lInItemID & "',PalletID='" & oNewPallet.PalletID & "',PalletDtlID='" & oPalletDtl.PalletDtlID & "'   Where DtlBarCode='" & Replace(BarCode, "'", "''") & "'")
                                                End If
                                            Next
                                        End If
                                    End If

                                    ' PrePalletID must be copied before the next statement
                                    ' overwrites PalletID. The target takes the new pallet and the
                                    ' origin's LCStatus.
                                    G_objService.DB_ExecUpdateSQL("update MTLocation set PrePalletID=PalletID " & " where LocationNo='" & Replace(strToLocation, "'", "''") & "'")
                                    G_objService.DB_ExecUpdateSQL("update MTLocation set LCStatus=(select LCStatus from MTLocation where LocationNo='" & Replace(FromLocation, "'", "''") & "'),PalletID='" & oNewPallet.PalletID & "' where LocationNo='" & Replace(strToLocation, "'", "''") & "'")
                                    ' The source pallet is reloaded after CheckTotal, so
                                    ' PalletPcsQty is read back from the database once the detail
                                    ' has left it.
                                    oOtPallet.CheckTotal(oOtPallet.PalletID)
                                    If oOtPallet.LoadFromDB(oOtPallet.PalletID) = True Then
                                        If oOtPallet.PalletPcsQty = 0 Then
                                            ' The origin location keeps its previous pallet in
                                            ' PrePalletID, then is marked free with LCStatus 0 and
                                            ' PalletID -1.
                                            G_objService.DB_ExecUpdateSQL("update MTLocation set PrePalletID=PalletID " & " where LocationNo='" & Replace(oOtPallet.LocationNo, "'", "''") & "'")
                                            G_objService.DB_ExecUpdateSQL("update MTLocation set LCStatus=0,PalletID=-1 where LocationNo='" & Replace(oOtPallet.LocationNo, "'", "''") & "'")

                                        End If

                                    End If
                                End If
                            End If
                        End If
                    Else

                    End If
                Else
                    ' The target already holds a pallet, so no pallet is created; stock is added
                    ' to the pallet recorded on the target location.
                    If oOtPallet.ClearFlag = 1 Then '整批移位

                        ' The inventory line is split or switched exactly as on the empty-target
                        ' path.
                        lInItemID = ChangeInItemStatus(oPalletDtl.InItemID, lLocationStatus, lQty)

                        If oPalletDtl.PalletInCount <> lQty Then

                            ' Partial move onto an occupied location. The source detail is reduced
                            ' and saved, then a new detail for lQty is added to the target's
                            ' existing pallet.
                            oPalletDtl.PalletInCount = oPalletDtl.PalletInCount - lQty
                            oPalletDtl.SaveToDB()
                            oNewPallet.SetService(G_objService)
                            If oNewPallet.LoadFromDB(ToLocation.PalletID) = True Then
                                oNewPalletDtl.SetService(G_objService)
                                oNewPalletDtl.ClearData(False)
                                oNewPalletDtl.InItemID = lInItemID
                                oNewPalletDtl.PalletID = oNewPallet.PalletID
                                oNewPalletDtl.PalletInCount = lQty
                                MoveLocation = oNewPalletDtl.SaveToDB()
                                If strBoolean = True Then
                                    Dim BarCode As String = ""
                                    For i As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(strBarCodes), ",")
                                        BarCode = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(strBarCodes), i, ","))
                                        If BarCode <> "" Then
                                            G_objService.DB_ExecSelectSQL("update WMSInItemDtl set InMainID='" & oNewPallet.InMainID & "',InItemID='" & lInItemID & "',PalletID='" & oNewPallet.PalletID & "',PalletDtlID='" & oNewPalletDtl.PalletDtlID & "'   Where DtlBarCode='" & Replace(BarCode, "'", "''") & "'")
                                        End If
                                    Next
                                End If

                            End If
                        Else

                            ' Whole move onto an occupied location. The existing detail row is
                            ' reassigned to the target's pallet.
                            If oPalletDtl.PalletInCount = lQty Then


                                If oNewPallet.LoadFromDB(ToLocation.PalletID) = True Then
                                    oPalletDtl.InItemID = lInItemID
                                    oPalletDtl.PalletID = oNewPallet.PalletID
                                    oPalletDtl.PalletInCount = lQty
                                    If oPalletDtl.SaveToDB = True Then
                                        MoveLocation = True

                                        If strBoolean = True Then
                                            Dim BarCode As String = ""

                                            For i As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.SB_MyTrim(strBarCodes), ",")
                                                BarCode = G_objService.SB_MyTrim(G_objService.SB_SeperateGetItem(G_objService.SB_MyTrim(strBarCodes), i, ","))
                                                If BarCode <> "" Then
                                                    G_objService.DB_ExecSelectSQL("update WMSInItemDtl set InMainID='" & oNewPallet.InMainID & "',InItemID='" & lInItemID & "',PalletID='" & oNewPallet.PalletID & "',PalletDtlID='" & oPalletDtl.PalletDtlID & "'   Where DtlBarCode='" & Replace(BarCode, "'", "''") & "'")
                                                End If
                                            Next

                                        End If
                                        ' If the source pallet is now empty, only the origin
                                        ' location is freed; the target row already holds its
                                        ' pallet and is left as it is.
                                        oOtPallet.CheckTotal(oOtPallet.PalletID)
                                        If oOtPallet.LoadFromDB(oOtPallet.PalletID) = True Then

                                            If oOtPallet.PalletPcsQty = 0 Then

                                                G_objService.DB_ExecUpdateSQL("update MTLocation set PrePalletID=PalletID " & " where LocationNo='" & Replace(oOtPallet.LocationNo, "'", "''") & "'")
                                                G_objService.DB_ExecUpdateSQL("update MTLocation set LCStatus=0,PalletID=-1 where LocationNo='" & Replace(oOtPallet.LocationNo, "'", "''") & "'")

                                            End If

                                        End If
                                    End If
                                End If
                            End If


                        End If
                    Else

                    End If
                End If
            End If
        End If

    End Function


    '返回Inventory Line ID
    Public Function ChangeInItemStatus(ByVal lInItemID As Integer, ByVal lInItemStatus As Integer, ByVal lQty As Integer) As Integer
        ' Returns 0 when the line cannot be loaded or when the status is neither Empty nor
        ' PICKAllocated.
        ChangeInItemStatus = 0

        Dim oInItem As New WMSInItem
        oInItem.SetService(G_objService)
        If oInItem.LoadFromDB(lInItemID) = False Then Exit Function

        ' The two branches mirror each other. Empty stock is switched to PICKAllocated, and
        ' PICKAllocated stock is switched to Empty. The quantity moved decides between a split and
        ' an in-place change.
        If lInItemStatus = InItemStatus.Empty Then
            ' Partial quantity. A new line copies the descriptive fields, gets lQty, and starts
            ' with its out and pre-out counters at zero.
            If oInItem.InItemQty <> lQty Then
                Dim oNewInItem As New WMSInItem
                oNewInItem.SetService(G_objService)
                oNewInItem.InItemColor = oInItem.InItemColor
                oNewInItem.InItemCode = oInItem.InItemCode
                oNewInItem.InItemCargoModel = oInItem.InItemCargoModel
                oNewInItem.InItemCargoNo = oInItem.InItemCargoNo
                ' The cargo name is taken from MTMaterial's MaterialNameC; if the material row is
                ' missing, the name is left unset.
                Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(oInItem.InItemCargoNo, "'", "''") & "' ")
                If rs.EOF = False Then oNewInItem.InItemCargoName = G_objService.SB_MyTrim(rs.Fields("MaterialNameC").Value)
                oNewInItem.InItemCodeNo = oInItem.InItemCodeNo
                oNewInItem.InItemStyleNo = oInItem.InItemStyleNo
                oNewInItem.InItemNote = oInItem.InItemNote
                oNewInItem.InItemLength = oInItem.InItemLength
                oNewInItem.InItemWidth = oInItem.InItemWidth
                oNewInItem.InItemHeight = oInItem.InItemHeight
                oNewInItem.ProductionDate = oInItem.ProductionDate
                oNewInItem.OverDate = oInItem.OverDate
                oNewInItem.OverPersonNo = oInItem.OverPersonNo
                oNewInItem.InItemPCSPerPallet = oInItem.InItemPCSPerPallet
                oNewInItem.PackageName = oInItem.PackageName
                oNewInItem.InItemDesc = oInItem.InItemDesc
                oNewInItem.ItemLock = oInItem.ItemLock
                oNewInItem.InItemLocation = oInItem.InItemLocation
                oNewInItem.InItemNetWt = oInItem.InItemNetWt
                oNewInItem.OutPreItemQty = 0
                oNewInItem.InItemOutQty = 0
                oNewInItem.InItemOutPkgQty = 0

                oNewInItem.InItemQty = lQty
                oNewInItem.InQtyPerPackage = oInItem.InQtyPerPackage
                ' The package count is rounded up; for example, 25 pieces at 10 per package gives
                ' 3 packages.
                oNewInItem.InPackageQty = Math.Ceiling(lQty / oInItem.InQtyPerPackage)

                ' Unit volume is length times width times height divided by 1,000,000 (the
                ' *1000/1000 cancels out), formatted to four decimals; for example, 100×50×40
                ' gives 0.2000.
                oNewInItem.InItemVolumn = Format(oInItem.InItemLength * oInItem.InItemWidth * oInItem.InItemHeight / 1000000 * 1000 / 1000, "0.0000")
                oNewInItem.InItemTolVol = System.Math.Round(lQty * oNewInItem.InItemVolumn * 100) / 100
                oNewInItem.InItemWeight = oInItem.InItemWeight
                oNewInItem.InItemTolWt = System.Math.Round(lQty * oInItem.InItemWeight * 100) / 100


                oNewInItem.InItemPri = oInItem.InItemPri
                oNewInItem.InItemAmount = System.Math.Round(oInItem.InItemPri * lQty * 100) / 100

                oNewInItem.InItemStatus = InItemStatus.PICKAllocated
                ' FromInItemID links the split-off line back to the line it came from.
                oNewInItem.FromInItemID = oInItem.InItemID


                oNewInItem.InMainID = oInItem.InMainID
                ' The new line is saved first, so its InItemID is available as the return value.
                oNewInItem.SaveToDB()

                ' The source line keeps the remainder. For example, 60 minus 25 leaves 35, with
                ' packages ceil(35/10) = 4. Totals are rounded to two decimals by
                ' Round(x*100)/100.
                oInItem.InItemQty = oInItem.InItemQty - lQty
                oInItem.InPackageQty = Math.Ceiling(oInItem.InItemQty / oInItem.InQtyPerPackage)
                oInItem.InItemTolVol = System.Math.Round(oInItem.InItemQty * oNewInItem.InItemVolumn * 100) / 100
                oInItem.InItemTolWt = System.Math.Round(oInItem.InItemQty * oInItem.InItemWeight * 100) / 100
                oInItem.InItemAmount = System.Math.Round(oInItem.InItemPri * oInItem.InItemQty * 100) / 100

                oInItem.SaveToDB()
                ChangeInItemStatus = oNewInItem.InItemID

            Else
                ' Whole quantity. The status is flipped in place and the same ID is returned, so
                ' the caller keeps the existing line.
                oInItem.InItemStatus = InItemStatus.PICKAllocated
                oInItem.SaveToDB()
                ChangeInItemStatus = oInItem.InItemID
            End If
        ElseIf lInItemStatus = InItemStatus.PICKAllocated Then
            ' Mirror of the Empty branch: the split-off part is marked Empty and the source line
            ' keeps its status with the reduced quantity.
            If oInItem.InItemQty <> lQty Then

                Dim oNewInItem As New WMSInItem
                oNewInItem.SetService(G_objService)
                oNewInItem.InItemColor = oInItem.InItemColor
                oNewInItem.InItemCode = oInItem.InItemCode
                oNewInItem.InItemCargoModel = oInItem.InItemCargoModel
                oNewInItem.InItemCargoNo = oInItem.InItemCargoNo
                Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(oInItem.InItemCargoNo, "'", "''") & "' ")
                If rs.EOF = False Then oNewInItem.InItemCargoName = G_objService.SB_MyTrim(rs.Fields("MaterialNameC").Value)
                oNewInItem.InItemCodeNo = oInItem.InItemCodeNo
                oNewInItem.InItemStyleNo = oInItem.InItemStyleNo
                oNewInItem.InItemNote = oInItem.InItemNote
                oNewInItem.InItemLength = oInItem.InItemLength
                oNewInItem.InItemWidth = oInItem.InItemWidth
                oNewInItem.InItemHeight = oInItem.InItemHeight
                oNewInItem.ProductionDate = oInItem.ProductionDate
                oNewInItem.OverDate = oInItem.OverDate
                oNewInItem.OverPersonNo = oInItem.OverPersonNo
                oNewInItem.InItemPCSPerPallet = oInItem.InItemPCSPerPallet
                oNewInItem.PackageName = oInItem.PackageName
                oNewInItem.InItemDesc = oInItem.InItemDesc
                oNewInItem.ItemLock = oInItem.ItemLock
                oNewInItem.InItemLocation = oInItem.InItemLocation
                oNewInItem.InItemNetWt = oInItem.InItemNetWt
                oNewInItem.OutPreItemQty = 0
                oNewInItem.InItemOutQty = 0
                oNewInItem.InItemOutPkgQty = 0

                oNewInItem.InItemQty = lQty
                oNewInItem.InQtyPerPackage = oInItem.InQtyPerPackage
                oNewInItem.InPackageQty = Math.Ceiling(lQty / oInItem.InQtyPerPackage)

                oNewInItem.InItemVolumn = Format(oInItem.InItemLength * oInItem.InItemWidth * oInItem.InItemHeight / 1000000 * 1000 / 1000, "0.0000")
                oNewInItem.InItemTolVol = System.Math.Round(lQty * oNewInItem.InItemVolumn * 100) / 100
                oNewInItem.InItemWeight = oInItem.InItemWeight
                oNewInItem.InItemTolWt = System.Math.Round(lQty * oInItem.InItemWeight * 100) / 100


                oNewInItem.InItemPri = oInItem.InItemPri
                oNewInItem.InItemAmount = System.Math.Round(oInItem.InItemPri * lQty * 100) / 100

                oNewInItem.InItemStatus = InItemStatus.Empty
                oNewInItem.FromInItemID = oInItem.InItemID


                oNewInItem.InMainID = oInItem.InMainID
                oNewInItem.SaveToDB()

                oInItem.InItemQty = oInItem.InItemQty - lQty
                oInItem.InPackageQty = Math.Ceiling(oInItem.InItemQty / oInItem.InQtyPerPackage)
                oInItem.InItemTolVol = System.Math.Round(oInItem.InItemQty * oNewInItem.InItemVolumn * 100) / 100
                oInItem.InItemTolWt = System.Math.Round(oInItem.InItemQty * oInItem.InItemWeight * 100) / 100
                oInItem.InItemAmount = System.Math.Round(oInItem.InItemPri * oInItem.InItemQty * 100) / 100

                oInItem.SaveToDB()
                ChangeInItemStatus = oNewInItem.InItemID

            Else
                ' Whole quantity: the line becomes Empty in place and keeps its ID.
                oInItem.InItemStatus = InItemStatus.Empty
                oInItem.SaveToDB()
                ChangeInItemStatus = oInItem.InItemID
            End If

        End If
    End Function

End Class
