' Lets the user enter and save item lines for an outbound pre-record in an editable grid.
' Page_Load runs on every request, including the save postback. It reads the OrderBillID and
' lMainkey request values, sets the save button's text and tooltip, and attaches client-side
' key-up scripts to the grid columns. BtnSave_ServerClick then calls SaveEditGrid, which turns
' each grid row into a WMSOutPreItem and saves it. It then raises lOK to 1. The public fields
' lOrderBillID, lMainkey and lOK hold the state shared between Page_Load and the save path.
Imports System.Web
Imports System.Web.SessionState
Imports CalvoBex
Imports ADODB

Partial Public Class WMSOutPreItemQuickGroup
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Parent order bill taken from the request; when it is positive, new rows are attached to it
    ''' and their OutPreMainID is set to -1.
    ''' </summary>
    Public lOrderBillID As Integer
    ''' <summary>
    ''' Main record key taken from the request; it is used as OutPreMainID for new rows only when
    ''' lOrderBillID is not positive.
    ''' </summary>
    Public lMainkey As Integer
    ''' <summary>
    ''' Stays 0 until a save click has run SaveEditGrid, then becomes 1, even if some rows failed
    ''' and left a message in m_strErrorMsg.
    ''' </summary>
    Public lOK As Integer = 0

    Dim oMakeFee As New AWSvcMain.FunMakeFee

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object

#End Region

    ''' <summary>
    ''' In ASP.NET, Load runs before postback events, so the request values and grid scripts are set
    ''' up again here before BtnSave_ServerClick runs.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Request(...) searches the query string, form, cookies and server variables in turn;
        ' SB_MyVal turns the found value into the number stored here.
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        lMainkey = G_objService.SB_MyVal(Request("lMainkey"))

        ' The button text and title are looked up through DB_GetFieldCaption by caption ID instead
        ' of being written into the page.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
        Dim sColAttScriptOnKeyUp As String
        '设置前端VBSCRIPT事件脚本
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoNo")) = "MTMaterialNo',0,'%ROW%"

        ' The column indexes are resolved on the server and written into the script text, so the
        ' client function receives positions, not names. After %ROW% it gets twelve indexes in a
        ' fixed order: length, width, height, package qty, volume, price, amount, weight, total
        ' weight, total volume, qty per package and qty. If Length were column 3 and Width column
        ' 4, the text would begin "onkeyup|OnGridTotalQty(%ROW%,3,4,". Any change to this argument
        ' order must match the client function.
        sColAttScriptOnKeyUp = "onkeyup|OnGridTotalQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("OutPreItemLength") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemWidth") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemHeight") & "," & CtlGridEdit1.CvtColNameToIdx("OutPrePackageQty") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemVolumn") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemPri") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemAmount") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemWeight") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemTolWt") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemTolVol") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreQtyPerPackage") & "," & CtlGridEdit1.CvtColNameToIdx("OutPreItemQty") & ")"
        ' The same handler goes on eleven columns; OutPreItemAmount's index is passed to the
        ' function, but editing that column does not trigger it.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemLength")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemWidth")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemHeight")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPrePackageQty")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemPri")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemTolWt")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemTolVol")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemVolumn")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemWeight")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreQtyPerPackage")) = sColAttScriptOnKeyUp
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OutPreItemQty")) = sColAttScriptOnKeyUp
        ' Twenty blank rows are offered for entry; they have no ID in column 0, so SaveEditGrid
        ' treats them as new items.
        CtlGridEdit1.NewRowCount = 20

        ' 检查用户权限
        PrvCheck()

    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveEditGrid()
        lOK = 1
    End Sub

    ''' <summary>
    ''' One WMSOutPreItem object is reused for every row. LoadFromDB or ClearData resets it at the
    ''' start of each pass, so values from the previous row do not carry over.
    ''' </summary>
    Private Sub SaveEditGrid()
        Dim iCou, iColIdx As Integer

        Dim objItem As New Fennoza.AWWMSMain.WMSOutPreItem
        '返回的物料编号和名称
        Dim rsTemp As Recordset
        objItem.SetService(G_objService)
        ' Column 0 holds the item ID. A positive value means an existing item; an empty or zero
        ' value means a new row.
        For iCou = 0 To CtlGridEdit1.Rows - 1
            'update
            If G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, 0)) > 0 Then
                ' Existing rows start from their stored values, so any column missing from the
                ' grid keeps what is already in the database.
                objItem.LoadFromDB(CtlGridEdit1.CellData(iCou, 0))
            Else
                ' New rows start from cleared data, with OutPreMainID defaulted to -1 before the
                ' parent link is chosen below.
                objItem.ClearData(False)
                objItem.OutPreMainID = -1
                ' Re-read from the request for each new row, giving the same values that Page_Load
                ' obtained.
                lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
                lMainkey = G_objService.SB_MyVal(Request("lMainkey"))

                ' A new item is linked to exactly one parent, and the other link is set to -1.
                ' With OrderBillID=57 and lMainkey=12, the result is OrderBillID 57 and
                ' OutPreMainID -1. With OrderBillID absent, the result is OrderBillID -1 and
                ' OutPreMainID 12.
                If lOrderBillID > 0 Then
                    objItem.OrderBillID = lOrderBillID
                    objItem.OutPreMainID = -1
                Else
                    objItem.OrderBillID = -1
                    objItem.OutPreMainID = lMainkey
                End If

            End If


            ' Each column is copied only when CvtColNameToIdx returns an index of 0 or more, so a
            ' grid layout without that column leaves the property as loaded or cleared.
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoModel")

            If iColIdx >= 0 Then
                objItem.OutPreItemCargoModel = CtlGridEdit1.CellData(iCou, iColIdx)
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoNo")
            If iColIdx >= 0 Then
                objItem.OutPreItemCargoNo = CtlGridEdit1.CellData(iCou, iColIdx)
                ' The cargo number is looked up in MTMaterial, with single quotes doubled inside
                ' the literal; & "" turns a Nothing cell into an empty string. If no material
                ' matches, the cargo name keeps its loaded or cleared value.
                rsTemp = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(CtlGridEdit1.CellData(iCou, CtlGridEdit1.CvtColNameToIdx("OutPreItemCargoNo")) & "", "'", "''") & "' ", False)
                If Not rsTemp.EOF Then
                    objItem.OutPreItemCargoName = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNameC").Value)
                End If

            End If

            ' Numeric columns pass through SB_MyVal, and text columns pass through SB_MyTrim,
            ' before they are assigned.
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemQty")
            If iColIdx >= 0 Then
                objItem.OutPreItemQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemPri")
            If iColIdx >= 0 Then
                objItem.OutPreItemPri = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemAmount")
            If iColIdx >= 0 Then
                objItem.OutPreItemAmount = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemDesc")
            If iColIdx >= 0 Then
                objItem.OutPreItemDesc = CtlGridEdit1.CellData(iCou, iColIdx)
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemLength")
            If iColIdx >= 0 Then
                objItem.OutPreItemLength = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemWidth")
            If iColIdx >= 0 Then
                objItem.OutPreItemWidth = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemHeight")
            If iColIdx >= 0 Then
                objItem.OutPreItemHeight = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If

            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemVolumn")
            If iColIdx >= 0 Then
                objItem.OutPreItemVolumn = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemNetWt")
            If iColIdx >= 0 Then
                objItem.OutPreItemNetWt = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemWeight")
            If iColIdx >= 0 Then
                objItem.OutPreItemWeight = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If

            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolWt")
            If iColIdx >= 0 Then
                objItem.OutPreItemTolWt = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemTolVol")
            If iColIdx >= 0 Then
                objItem.OutPreItemTolVol = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPrePackageID")
            If iColIdx >= 0 Then
                objItem.OutPrePackageID = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If

            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPrePackageQty")
            If iColIdx >= 0 Then
                objItem.OutPrePackageQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreQtyPerPackage")
            If iColIdx >= 0 Then
                objItem.OutPreQtyPerPackage = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemColor")
            If iColIdx >= 0 Then
                objItem.OutPreItemColor = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCode")
            If iColIdx >= 0 Then
                objItem.OutPreItemCode = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemPri")
            If iColIdx >= 0 Then
                objItem.OutPreItemPri = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemAmount")
            If iColIdx >= 0 Then
                objItem.OutPreItemAmount = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemNote")
            If iColIdx >= 0 Then
                objItem.OutPreItemNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemHSCode")
            If iColIdx >= 0 Then
                objItem.OutPreItemHSCode = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemCodeNo")
            If iColIdx >= 0 Then
                objItem.OutPreItemCodeNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemStyleNo")
            If iColIdx >= 0 Then
                objItem.OutPreItemStyleNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemStatus")
            If iColIdx >= 0 Then
                objItem.OutPreItemStatus = G_objService.SB_MyVal(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("PackageName")
            If iColIdx >= 0 Then
                objItem.PackageName = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch1No")
            If iColIdx >= 0 Then
                objItem.OutPreItemMatch1No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch2No")
            If iColIdx >= 0 Then
                objItem.OutPreItemMatch2No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch3No")
            If iColIdx >= 0 Then
                objItem.OutPreItemMatch3No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch4No")
            If iColIdx >= 0 Then
                objItem.OutPreItemMatch4No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            iColIdx = CtlGridEdit1.CvtColNameToIdx("OutPreItemMatch5No")
            If iColIdx >= 0 Then
                objItem.OutPreItemMatch5No = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iCou, iColIdx))
            End If
            ' When ObjStatus is nonzero, the item is saved whatever its package quantity.
            If objItem.ObjStatus <> 0 Then
                If objItem.SaveToDB() Then
                Else
                    ' Each failing row overwrites m_strErrorMsg and the loop goes on with the next
                    ' row, so only the last failure message is kept.
                    m_strErrorMsg = objItem.ErrorMessage
                End If
            Else
                ' When ObjStatus is 0, the item is saved only if OutPrePackageQty is positive, so
                ' untouched blank rows with a zero package quantity are passed over.
                If objItem.OutPrePackageQty > 0 Then
                    If objItem.SaveToDB() Then
                        ' The new ID is written back into column 0, so a later save sends this row
                        ' through the LoadFromDB branch.
                        CtlGridEdit1.CellData(iCou, 0) = objItem.OutPreItemID
                    Else
                        m_strErrorMsg = objItem.ErrorMessage
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub PrvCheck()
    End Sub

End Class
