Imports System.Data.OleDb
''' <summary>
''' Code-behind that edits one planned outbound item. It holds the item and its parent plan, and
''' moves values between them and the form controls in both directions.
''' </summary>
Public Class WMSOutPreItemRec
    Inherits WelraVio.SysPageBase
#Region " Web Form Designer 生成的代码 "
    ''' <summary>
    ''' ASP.NET builds a new page instance for every request, so this object starts empty each time.
    ''' It has to be loaded again with LoadFromDB on the first display and again in the save
    ''' handler.
    ''' </summary>
    Public oWMSOutPreItem As New Fennoza.AWWMSMain.WMSOutPreItem

    ''' <summary>
    ''' Loaded only inside PrvCheck, and only so its OutMainID can be read.
    ''' </summary>
    Public oWMSOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain

    ''' <summary>
    ''' Starts at -1, but Page_Load overwrites it on every request. It is copied onto the item only
    ''' when a new item is inserted.
    ''' </summary>
    Private lOrderBillID As Integer = -1

    ''' <summary>
    ''' Read from the "MainKey" request value. A value above zero means an existing item is edited;
    ''' zero or less means SaveToDB inserts a new item.
    ''' </summary>
    Private lKey As Integer
    ''' <summary>
    ''' Read from the "MyID" request value. SaveToObj copies it onto the item only when it is
    ''' positive, so an edited item keeps its stored parent if the value is missing.
    ''' </summary>
    Private lOutPreMainId As Integer
#End Region
    ''' <summary>
    ''' Set to 1 at the end of every save click, whether the save succeeded or failed. It is Public,
    ''' so the markup can read it.
    ''' </summary>
    Public lOK As Integer = 0
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        InitializeComponent()
    End Sub

#Region " EDP 生成代码 "
    ''' <summary>
    ''' Request values are read on every request, postbacks included, because the save handler runs
    ''' after Load and depends on lKey and lOutPreMainId. Controls are filled only on the first
    ''' request; on a postback they keep what the user posted.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oWMSOutPreItem.SetService(G_objService)
        lOutPreMainId = G_objService.SB_MyVal(Me.Request("MyID"))

        lKey = G_objService.SB_MyVal(Me.Request("MainKey"))
        lOrderBillID = G_objService.SB_MyVal(Me.Request("OrderBillID"))
        If Not IsPostBack Then
            If lKey > 0 Then
                ' If the load fails, the error is stored in m_strErrorMsg and also written to the
                ' response, and the controls stay empty.
                If oWMSOutPreItem.LoadFromDB(lKey) Then
                    ShowFrObj()
                    '1 已入库 不可修改
                    If oWMSOutPreItem.ReadyItemQty > 0 Then
                        PageLockForm()

                    End If
                Else
                    m_strErrorMsg = "Load Data Error!" & oWMSOutPreItem.ErrorMessage
                    Me.Response.Write(oWMSOutPreItem.ErrorMessage)
                End If
            Else
                ' For a new item, the form shows the default property values of the freshly built
                ' object.
                ShowFrObj()
            End If
        ElseIf lKey > 0 Then
            oWMSOutPreItem.LoadFromDB(lKey)
        End If

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        m_lInputChkIdx = 45101

        ' Each keystroke in the package count, quantity per package, item quantity and price
        ' fields runs the page script OnCheckAmount.
        nmOutPrePackageQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmOutPreQtyPerPackage.AttEvents = "onkeyup|OnCheckAmount()"
        nmOutPreItemQty.AttEvents = "onkeyup|OnCheckAmount()"

        ' Sets the selection parameter of the cargo-number picker. SaveToObj looks up the chosen
        ' number in MTMaterial by MaterialNo.
        mtOutPreItemCargoNo.SelPara = "MTMaterialNo"

        nmOutPreItemPri.AttEvents = "onkeyup|OnCheckAmount()"

        ' PrvCheck reads oWMSOutPreItem.OutPreMainID. On the first request of an existing item, it
        ' therefore depends on the LoadFromDB call above.
        Call PrvCheck()
    End Sub
#End Region
    ''' <summary>
    ''' Editing reloads the stored item before SaveToObj overlays the form values, so properties the
    ''' form does not carry keep their database values. Inserting fills a fresh object and also sets
    ''' OrderBillID.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRes As Boolean
        ' A form that PrvCheck or the first load has locked is not saved.
        If BtnSave.Disabled Then Exit Sub
        If lKey > 0 Then
            If oWMSOutPreItem.LoadFromDB(lKey) Then
                Call SaveToObj()
                bRes = oWMSOutPreItem.SaveToDB()
                If bRes = True Then
                    ' CheckTotal runs only after SaveToDB succeeds, and receives the item's own
                    ' OutPreItemID.
                    oWMSOutPreItem.CheckTotal(oWMSOutPreItem.OutPreItemID)

                    ' The DB_LoadOK status is recorded in ViewState only on the edit path.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.DB_LoadOK

                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSOutPreItem.ObjStatus) & "Save Data Error!" & oWMSOutPreItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oWMSOutPreItem.ErrorMessage & "Key=" & lKey
            End If
        Else
            Call SaveToObj()

            ' Read from the request again, exactly as in Page_Load. On the edit path OrderBillID
            ' is never assigned, so the stored value is kept.
            lOrderBillID = G_objService.SB_MyVal(Me.Request("OrderBillID"))
            oWMSOutPreItem.OrderBillID = lOrderBillID

            bRes = oWMSOutPreItem.SaveToDB()
            If bRes = True Then
                oWMSOutPreItem.CheckTotal(oWMSOutPreItem.OutPreItemID)
            Else
                m_strErrorMsg = "Save Data Error!" & oWMSOutPreItem.ErrorMessage
            End If
        End If
        ' Set whether or not the save succeeded; the error text, if any, is in m_strErrorMsg.
        lOK = 1
    End Sub
    ''' <summary>
    ''' Copies each item property into its control. This mirrors SaveToObj, so a field added to only
    ''' one of the two will not survive a save.
    ''' </summary>
    Private Sub ShowFrObj()
        ctOutPreItemTye.Value = oWMSOutPreItem.OutPreItemTye
        nmOutPreItemQty.Value = oWMSOutPreItem.OutPreItemQty
        nmOutPreItemPri.Value = oWMSOutPreItem.OutPreItemPri
        nmOutPreItemLength.Value = oWMSOutPreItem.OutPreItemLength
        nmOutPreItemWidth.Value = oWMSOutPreItem.OutPreItemWidth
        nmOutPreItemHeight.Value = oWMSOutPreItem.OutPreItemHeight
        nmOutPreItemWeight.Value = oWMSOutPreItem.OutPreItemWeight
        nmOutPreItemNetWt.Value = oWMSOutPreItem.OutPreItemNetWt

        nmOutPreItemVolumn.Value = oWMSOutPreItem.OutPreItemVolumn

        nmOutPreItemTolNetWt.Value = oWMSOutPreItem.OutPreItemTolNetWt
        nmOutPreItemTolWt.Value = oWMSOutPreItem.OutPreItemTolWt
        nmOutPreItemTolVol.Value = oWMSOutPreItem.OutPreItemTolVol
        nmOutPreItemAmount.Value = oWMSOutPreItem.OutPreItemAmount
        mtOutPreItemCargoNo.Value = oWMSOutPreItem.OutPreItemCargoNo

        txtOutPreItemCargoName.Value = oWMSOutPreItem.OutPreItemCargoName
        nmOutPreItemOutQty.Value = oWMSOutPreItem.OutPreItemOutQty

        nmOutPrePackageQty.Value = oWMSOutPreItem.OutPrePackageQty

        nmInStockPkgQty.Value = oWMSOutPreItem.InStockPkgQty
        nmInStockItemQty.Value = oWMSOutPreItem.InStockItemQty

        nmReadyPkgQty.Value = oWMSOutPreItem.ReadyPkgQty
        nmReadyItemQty.Value = oWMSOutPreItem.ReadyItemQty

        nmOutPreQtyPerPackage.Value = oWMSOutPreItem.OutPreQtyPerPackage
        txtOutPreItemColor.Value = oWMSOutPreItem.OutPreItemColor
        txtOutPreItemCode.Value = oWMSOutPreItem.OutPreItemCode
        txtOutPreItemHSCode.Value = oWMSOutPreItem.OutPreItemHSCode
        txtOutPreItemCargoModel.Value = oWMSOutPreItem.OutPreItemCargoModel
        txtOutPreItemDesc.Value = oWMSOutPreItem.OutPreItemDesc
        txtOutPreItemNote.Value = oWMSOutPreItem.OutPreItemNote
        txtOutPreItemStyleNo.Value = oWMSOutPreItem.OutPreItemStyleNo
        txtOutPreItemCodeNo.Value = oWMSOutPreItem.OutPreItemCodeNo
        txtPackageName.Value = oWMSOutPreItem.PackageName
        ctOutPreItemMatch1Type.Value = oWMSOutPreItem.OutPreItemMatch1Type
        ctOutPreItemMatch2Type.Value = oWMSOutPreItem.OutPreItemMatch2Type
        ctOutPreItemStatus.Value = oWMSOutPreItem.OutPreItemStatus
        txtOutPreItemMatch1No.Value = oWMSOutPreItem.OutPreItemMatch1No
        txtOutPreItemMatch2No.Value = oWMSOutPreItem.OutPreItemMatch2No
        txtOutPreItemMatch3No.Value = oWMSOutPreItem.OutPreItemMatch3No

    End Sub

    ''' <summary>
    ''' Copies the control values back onto the item. The cargo name is the exception: it comes from
    ''' MTMaterial, not from txtOutPreItemCargoName.
    ''' </summary>
    Private Sub SaveToObj()
        If lOutPreMainId > 0 Then
            oWMSOutPreItem.OutPreMainID = lOutPreMainId
        End If
        oWMSOutPreItem.OutPreItemTye = ctOutPreItemTye.Value
        oWMSOutPreItem.OutPreItemQty = nmOutPreItemQty.Value
        oWMSOutPreItem.OutPreItemPri = nmOutPreItemPri.Value
        oWMSOutPreItem.OutPreItemLength = nmOutPreItemLength.Value
        oWMSOutPreItem.OutPreItemWidth = nmOutPreItemWidth.Value
        oWMSOutPreItem.OutPreItemHeight = nmOutPreItemHeight.Value
        oWMSOutPreItem.OutPreItemWeight = nmOutPreItemWeight.Value
        oWMSOutPreItem.OutPreItemNetWt = nmOutPreItemNetWt.Value
        oWMSOutPreItem.OutPreItemVolumn = nmOutPreItemVolumn.Value

        oWMSOutPreItem.OutPreItemTolNetWt = nmOutPreItemTolNetWt.Value
        oWMSOutPreItem.OutPreItemTolWt = nmOutPreItemTolWt.Value
        oWMSOutPreItem.OutPreItemTolVol = nmOutPreItemTolVol.Value
        oWMSOutPreItem.OutPreItemAmount = nmOutPreItemAmount.Value
        oWMSOutPreItem.OutPreItemCargoNo = mtOutPreItemCargoNo.Value
        Dim rs As ADODB.Recordset
        ' Single quotes are doubled so the material number stays inside the SQL string literal;
        ' for example, A'1 becomes A''1.
        rs = G_objService.DB_ExecSelectSQL("SELECT * FROM MTMaterial where MaterialNo='" & Replace(mtOutPreItemCargoNo.Value, "'", "''") & "' ", False)
        ' When no material row matches, OutPreItemCargoName is left unchanged: the loaded name
        ' when editing, the object's default for a new item.
        If Not rs.EOF Then
            oWMSOutPreItem.OutPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("MaterialNameC").Value)
        End If
        oWMSOutPreItem.OutPreItemOutQty = nmOutPreItemOutQty.Value
        oWMSOutPreItem.OutPrePackageQty = nmOutPrePackageQty.Value
        ' In-stock and ready quantities are also written back from the form, so whatever values
        ' the form posts are saved.
        oWMSOutPreItem.InStockPkgQty = nmInStockPkgQty.Value
        oWMSOutPreItem.InStockItemQty = nmInStockItemQty.Value
        oWMSOutPreItem.ReadyPkgQty = nmReadyPkgQty.Value
        oWMSOutPreItem.ReadyItemQty = nmReadyItemQty.Value
        oWMSOutPreItem.OutPreQtyPerPackage = nmOutPreQtyPerPackage.Value
        oWMSOutPreItem.OutPreItemColor = txtOutPreItemColor.Value
        oWMSOutPreItem.OutPreItemCode = txtOutPreItemCode.Value
        oWMSOutPreItem.OutPreItemHSCode = txtOutPreItemHSCode.Value
        oWMSOutPreItem.OutPreItemCargoModel = txtOutPreItemCargoModel.Value
        oWMSOutPreItem.OutPreItemDesc = txtOutPreItemDesc.Value
        oWMSOutPreItem.OutPreItemNote = txtOutPreItemNote.Value
        oWMSOutPreItem.OutPreItemStyleNo = txtOutPreItemStyleNo.Value
        oWMSOutPreItem.OutPreItemCodeNo = txtOutPreItemCodeNo.Value
        oWMSOutPreItem.PackageName = txtPackageName.Value
        oWMSOutPreItem.OutPreItemMatch1Type = ctOutPreItemMatch1Type.Value
        oWMSOutPreItem.OutPreItemMatch2Type = ctOutPreItemMatch2Type.Value
        oWMSOutPreItem.OutPreItemStatus = ctOutPreItemStatus.Value
        oWMSOutPreItem.OutPreItemMatch1No = txtOutPreItemMatch1No.Value
        oWMSOutPreItem.OutPreItemMatch2No = txtOutPreItemMatch2No.Value
        oWMSOutPreItem.OutPreItemMatch3No = txtOutPreItemMatch3No.Value

    End Sub

    ''' <summary>
    ''' Loads the parent plan by the item's OutPreMainID and locks the form when that plan already
    ''' has an OutMainID above zero. The permission checks then run on every request, after that
    ''' lock.
    ''' </summary>
    Private Sub PrvCheck()
        oWMSOutPreMain.SetService(G_objService)
        oWMSOutPreMain.LoadFromDB(oWMSOutPreItem.OutPreMainID)
        Dim MainID As Integer = oWMSOutPreMain.OutMainID
        '已生成出管 不可再修改
        If MainID > 0 Then
            Call PageLockForm()
        End If
        Call PageChkPrvObject(0, oWMSOutPreItem)
        Call PageChkPrvForm(0)
    End Sub

End Class
