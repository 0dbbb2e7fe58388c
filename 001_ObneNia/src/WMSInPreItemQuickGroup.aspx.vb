' A web page for entering or editing many inbound pre-item rows in a grid at once, saving each row
' through a WMSInPreItem business object. Page_Load runs on every request: it reads the
' OrderBillID and lMainkey query values, sets the save button captions, attaches one client-side
' keyup handler to the size, quantity, weight and volume columns, and offers 20 blank rows.
' Because ASP.NET raises Load before control events, these fields are set by the time
' BtnSave_ServerClick runs. SaveEditGrid then walks every grid row and either loads an existing
' item or creates one linked to an order bill or a main record. It copies each column the grid
' actually has onto the item and saves it.
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex.SysCodeName
Imports CalvoBex.SysResource
Imports CalvoBex.SysConst
Imports WelraVio


Imports Fennoza.AWWMSMain
Imports CalvoBex.CtlBase
Imports AWSvcMain
Imports ADODB

Public Class WMSInPreItemQuickGroup
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Parent link for new items: a positive value here wins over lMainkey when SaveEditGrid links
    ''' new rows.
    ''' </summary>
    Public lOrderBillID As Integer
    Public lMainkey As Integer
    ''' <summary>
    ''' Stays 0 on ordinary loads and becomes 1 only after a save click; it is Public so the page
    ''' markup can reach it.
    ''' </summary>
    Public lOK As Integer = 0
    Dim oMakeFee As New AWSvcMain.FunMakeFee
#Region " Web 窗体设计器生成的代码 "

    'Web 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '需要将 Web 窗体设计器所需要的
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sSourceColAttScript As String
        ' Both IDs come from the request on each load, postbacks included, and pass through
        ' SB_MyVal to become numbers.
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        lMainkey = G_objService.SB_MyVal(Request("lMainkey"))

        ' Captions and tooltips are fetched by numeric caption code rather than hard-coded text.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")) = "MTMaterialNo',0,'%ROW%"
        ' Builds one "event|call" string whose arguments are column indexes looked up by name, in
        ' a fixed order: length, width, height, package qty, volume, price, amount, weight, total
        ' weight, total volume, qty per package, qty. For example, if length, width and height sit
        ' at columns 3, 4 and 5, it starts "onkeyup|OnGridTotalQty(%ROW%,3,4,5,...". The arguments
        ' are positional, so reordering them changes which column each one refers to.
        sSourceColAttScript = "onkeyup|OnGridTotalQty(%ROW%," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemLength") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") & "," & _
                                                CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemPri") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage") & "," & _
                                               CtlGridEdit1.CvtColNameToIdx("InPreItemQty") & _
                                               ")"
        ' The same script is attached to each editable input column, so a keystroke in any of them
        ' triggers the same call. InPreItemAmount is passed as an argument but is not given the
        ' handler itself.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemLength")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemPri")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")) = sSourceColAttScript
        
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage")) = sSourceColAttScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPreItemQty")) = sSourceColAttScript
        ' Twenty empty rows are offered for new items; SaveEditGrid skips new rows whose package
        ' quantity is not above zero.
        CtlGridEdit1.NewRowCount = 20
        PrvCheck()
    End Sub
    

    ''' <summary>
    ''' Runs after Page_Load, so lOrderBillID and lMainkey are already filled. lOK is set to 1
    ''' whether or not individual rows failed; failures appear only in m_strErrorMsg.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        SaveEditGrid()
        lOK = 1
    End Sub

    Private Sub SaveEditGrid()
        ' A single item object is reused for every row. Each iteration must therefore reset it,
        ' either through LoadFromDB or through ClearData, before any fields are copied.
        Dim objInPreItem As New Fennoza.AWWMSMain.WMSInPreItem
        Dim i As Integer
        Dim rs As Recordset
        objInPreItem.SetService(G_objService)
        ' Logs the grid row count under a debug label.
        G_objService.Sys_WriteDebug("CtlGridEdit1.Rows", CtlGridEdit1.Rows)
        For i = 0 To CtlGridEdit1.Rows - 1

            ' Column 0 holds the item ID. A positive ID loads that record for update, while an
            ' empty or zero cell means a new item.
            If G_objService.SB_MyVal(CtlGridEdit1.CellData(i, 0)) > 0 Then '更新数据
                objInPreItem.LoadFromDB(CtlGridEdit1.CellData(i, 0))
            Else

                ' Clears the values left over from the previous row before linking the new item to
                ' its parent.
                objInPreItem.ClearData(False)
                objInPreItem.InPreMainID = -1
                lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
                lMainkey = G_objService.SB_MyVal(Request("lMainkey"))
                ' Order bill takes precedence over the main record. Example: OrderBillID=15,
                ' lMainkey=7 gives OrderBillID 15 and InPreMainID -1. With OrderBillID=0 it gives
                ' OrderBillID -1 and InPreMainID 7.
                If lOrderBillID > 0 Then
                    objInPreItem.OrderBillID = lOrderBillID
                    objInPreItem.InPreMainID = -1

                Else
                    objInPreItem.OrderBillID = -1
                    objInPreItem.InPreMainID = lMainkey
                End If

            End If

            ' Every copy below is guarded by a column index of 0 or more, so only columns the grid
            ' defines are written. For existing rows, fields without a grid column keep their
            ' loaded values.
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCargoModel") >= 0 Then
                objInPreItem.InPreItemCargoModel = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoModel"))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo") >= 0 Then
                objInPreItem.InPreItemCargoNo = CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo"))
                ' Looks up the material whose MaterialNo equals the cargo number. Appending ""
                ' turns a Nothing cell into an empty string, and doubling single quotes keeps the
                ' value inside the SQL literal. The name is only set when a match exists;
                ' otherwise an existing row keeps its previous name.
                rs = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCargoNo")) & "", "'", "''") & "' ", False)
                If Not rs.EOF Then
                    objInPreItem.InPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("MaterialNameC").Value)
                End If

            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemQty") >= 0 Then
                ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim; that
                ' pattern holds for most of the assignments below.
                objInPreItem.InPreItemQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemQty")))
            End If


            ' The untrimmed description set here is overwritten later in the loop by the SB_MyTrim
            ' assignment of the same column.
            If CtlGridEdit1.CvtColNameToIdx("InPreItemDesc") >= 0 Then
                objInPreItem.InPreItemDesc = (CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemDesc")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemLength") >= 0 Then
                objInPreItem.InPreItemLength = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemLength")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemWidth") >= 0 Then
                objInPreItem.InPreItemWidth = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemWidth")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemHeight") >= 0 Then
                objInPreItem.InPreItemHeight = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemHeight")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn") >= 0 Then
                objInPreItem.InPreItemVolumn = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemVolumn")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt") >= 0 Then
                objInPreItem.InPreItemNetWt = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemNetWt")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemWeight") >= 0 Then
                objInPreItem.InPreItemWeight = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemWeight")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt") >= 0 Then
                objInPreItem.InPreItemTolWt = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemTolWt")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol") >= 0 Then
                objInPreItem.InPreItemTolVol = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemTolVol")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPrePackageID") >= 0 Then
                ' Package ID and package quantity are read as numbers. Package quantity also
                ' decides below whether a new row is saved at all.
                objInPreItem.InPrePackageID = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePackageID")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPrePackageQty") >= 0 Then
                objInPreItem.InPrePackageQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePackageQty")))
            End If
            
            If CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage") >= 0 Then
                objInPreItem.InPreQtyPerPackage = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreQtyPerPackage")))
            End If
            
            If CtlGridEdit1.CvtColNameToIdx("InPreItemColor") >= 0 Then
                objInPreItem.InPreItemColor = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemColor")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemCode") >= 0 Then
                objInPreItem.InPreItemCode = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCode")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemPri") >= 0 Then
                ' Price and amount are passed through SB_MyTrim rather than SB_MyVal, so any
                ' numeric conversion happens in the property assignment.
                objInPreItem.InPreItemPri = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemPri")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemAmount") >= 0 Then
                objInPreItem.InPreItemAmount = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemAmount")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemNote") >= 0 Then
                objInPreItem.InPreItemNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemNote")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("InPreItemHSCode") >= 0 Then
                objInPreItem.InPreItemHSCode = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemHSCode")))
            End If

            If CtlGridEdit1.CvtColNameToIdx("LocationNote") >= 0 Then
                objInPreItem.LocationNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocationNote")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo") >= 0 Then
                objInPreItem.InPreItemCodeNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemCodeNo")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo") >= 0 Then
                objInPreItem.InPreItemStyleNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemStyleNo")))
            End If

            ' The cell is parsed with DB_MyDate. When the result equals 1900-01-01, the current
            ' date and time is stored instead.
            If CtlGridEdit1.CvtColNameToIdx("ProductionDate") >= 0 Then
                objInPreItem.ProductionDate = G_objService.DB_MyDate(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate")))
                If objInPreItem.ProductionDate = CDate("1900-01-01") Then
                    objInPreItem.ProductionDate = Now()
                End If
            End If

            ' The status cell is read as a number.
            If CtlGridEdit1.CvtColNameToIdx("InPreItemStatus") >= 0 Then
                objInPreItem.InPreItemStatus = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemStatus")))
            End If


            If CtlGridEdit1.CvtColNameToIdx("InPreItemDesc") >= 0 Then
                objInPreItem.InPreItemDesc = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemDesc")))
            End If
            ' Pieces per pallet is read as a number.
            If CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet") >= 0 Then
                objInPreItem.InPrePCSPerPallet = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPrePCSPerPallet")))

            End If
            If CtlGridEdit1.CvtColNameToIdx("PackageName") >= 0 Then
                objInPreItem.PackageName = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("PackageName")))
            End If
            ' The five match-number columns are copied the same way, each only if its column
            ' exists.
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No") >= 0 Then
                objInPreItem.InPreItemMatch1No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch1No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch2No") >= 0 Then
                objInPreItem.InPreItemMatch2No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch2No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch3No") >= 0 Then
                objInPreItem.InPreItemMatch3No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch3No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch4No") >= 0 Then
                objInPreItem.InPreItemMatch4No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch4No")))
            End If
            If CtlGridEdit1.CvtColNameToIdx("InPreItemMatch5No") >= 0 Then
                objInPreItem.InPreItemMatch5No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPreItemMatch5No")))
            End If
            
            ' Existing items, meaning any object status other than new, are always saved. New
            ' items are saved only when InPrePackageQty is above zero, so untouched blank rows
            ' produce no records. Example: a new row with quantity 10 but package qty 0 is not
            ' saved.
            If objInPreItem.ObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW Then
                If objInPreItem.SaveToDB() Then
                    '成功
                Else

                    ' m_strErrorMsg is overwritten by each failing row, so after the loop it holds
                    ' only the last failure.
                    m_strErrorMsg = objInPreItem.ErrorMessage
                End If
            Else
                If objInPreItem.InPrePackageQty > 0 Then
                    If objInPreItem.SaveToDB() Then
                        ' Writes the new ID into column 0, so on a later save the positive ID
                        ' sends this row down the load-and-update branch instead of inserting it
                        ' again.
                        CtlGridEdit1.CellData(i, 0) = objInPreItem.InPreItemID
                    Else

                        m_strErrorMsg = objInPreItem.ErrorMessage

                    End If
                End If
            End If

        Next i
    End Sub
    Public Sub TestFun()

    End Sub
    ''' <summary>
    ''' Called at the end of every Page_Load; its body is empty, so the call currently has no
    ''' effect.
    ''' </summary>
    Private Sub PrvCheck()

    End Sub
    
End Class
