' Looks up an outbound pre-order by the barcode typed into txtBarCode and shows it as a read-only
' form with its item rows in a grid. Page_Load drives the whole flow: it finds the record's ID
' with an ADODB query, loads it into oOutPreMain, then either shows and fills the header controls
' or hides them. It always fills the item grid through SetDataByCustomer, using a separate OleDb
' connection. The header controls are then locked and the barcode box is cleared. VisibleFalse,
' VisibleTrue, LockTrue and ShowFrObj each handle the same list of header controls.
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Data.OleDb

Public Class WMSOpOutPreMainRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new instance is created for each request, so its fields describe only the record loaded in
    ''' the current Page_Load.
    ''' </summary>
    Public oOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain

#Region " 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '不要删除或移动下面的代码行!
        '
        InitializeComponent()
        ' This flag belongs to the base page and is set during Init, before Load runs.
        m_bCheckLogin = False
    End Sub

#End Region
    ''' <summary>
    ''' There is no IsPostBack check, so each request, including postbacks, runs the lookup again
    ''' from whatever is currently in txtBarCode.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rs As ADODB.Recordset
        Dim bok As Boolean


        ' Only the first 12 characters of the scanned value are compared, and single quotes are
        ' doubled so they stay inside the SQL literal. For example, "AB'C" becomes 'AB''C'. The
        ' OutPreBarCode<>'' test means an empty textbox can never match a row with a blank
        ' barcode, so a blank scan falls to the Else branch.
        rs = G_objService.DB_ExecSelectSQL("Select OutPreMainID From WMSOutPreMain Where  OutPreBarCode<>'' and OutPreBarCode='" & Replace(Strings.Left(txtBarCode.Value, 12), "'", "''") & "'", False)
        If Not rs.EOF Then
            ' SetService must be called before LoadFromDB so the object has a database service to
            ' load with.
            oOutPreMain.SetService(G_objService)
            ' Only the first row returned is used, and its ID is converted with CInt.
            bok = oOutPreMain.LoadFromDB(CInt(rs.Fields(0).Value))
            If bok Then
                VisibleTrue()
                ShowFrObj()
            Else
                ' On failure the header controls keep their current visibility and are not filled,
                ' but the object's error text is kept in m_strErrorMsg and written straight into
                ' the response.
                m_strErrorMsg = "Load Data Error!" & oOutPreMain.ErrorMessage
                Response.Write(oOutPreMain.ErrorMessage)

            End If
            ' This runs whether or not the load succeeded, using whatever OutPreMainID the object
            ' holds at that point.
            SetDataByCustomer(oOutPreMain.OutPreMainID)

        Else
            VisibleFalse()
            ' When the barcode is not found, -1 is passed so the grid is still bound, filtered on
            ' item rows whose OutPreMainID is -1.
            SetDataByCustomer(-1)
        End If
        ' The controls are locked on every path, so this page always displays the record and never
        ' edits it.
        LockTrue()
        ' Clearing the box means a postback without a new scan finds no barcode and takes the
        ' not-found path.
        txtBarCode.Value = ""



    End Sub
    Sub SetDataByCustomer(ByVal lOutPreMainID As Integer)


        Dim sSQL As String
        sSQL = ""
        ' Each item row must have a matching MTMaterial row (inner join) to supply MaterialNameE.
        ' The second alias, CargoNo, uses the legacy SQL Server *= outer join, so CargoName is
        ' null when no material matches instead of dropping the row. The ID is embedded as a
        ' quoted literal, for example '-1' in the not-found case.
        sSQL = "Select WMSOutPreItem.*,MTMaterial.MaterialNameE as MaterialNameE,CargoNo.MaterialNameC as CargoName from WMSOutPreItem,MTMaterial,WMSOutPreMain,MTMaterial As CargoNo " & _
          " where WMSOutPreMain.OutPreMainID=WMSOutPreItem.OutPreMainID " & _
          " and MTMaterial.MaterialNo=WMSOutPreItem.OutPreItemCargoNo" & _
          " And WMSOutPreItem.OutPreItemCargoNo *= CargoNo.MaterialNo " & _
          " and WMSOutPreItem.OutPreMainID='" & lOutPreMainID & "' "

        Dim oData As New DataTable

        ' This opens its own OleDb connection built from the first connection string of the shared
        ' service, separate from the ADODB query in Page_Load.
        Dim oConn As New Data.OleDb.OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            oConn.Open()
        Catch ex As Exception

        End Try

        Try
        Dim oCmd As New OleDbCommand()
        oCmd.Connection = oConn
        oCmd.CommandType = CommandType.Text
        oCmd.CommandText = sSQL
        Dim Adapter As New OleDb.OleDbDataAdapter()
        Adapter.SelectCommand = oCmd
        Dim ds As New DataSet()
        ' The table is named "PicPath" inside the DataSet; binding the grid to the DataSet
        ' displays its first table.
        Adapter.Fill(ds, "PicPath")
        grdMessage.DataSource = ds
        grdMessage.DataBind()
        Finally
            ' Finally disposes the connection whether the fill and bind succeed or throw.
            oConn.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' This copies each loaded property onto its matching control. It is only meaningful after
    ''' LoadFromDB has returned True.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOutPreMainFlowNo.Value = oOutPreMain.OutPreMainFlowNo
        txtOutPreMainCode.Value = oOutPreMain.OutPreMainCode
        dtOutPreMainDate.Value = oOutPreMain.OutPreMainDate
        txtOutPreMainTime.Value = oOutPreMain.OutPreMainTime
        nmOutPreMainQuantity.Value = oOutPreMain.OutPreMainQuantity
        ctOutPreMainStatus.Value = oOutPreMain.OutPreMainStatus
        txtOutPreMainNote.Value = oOutPreMain.OutPreMainNote
        mtOutPrePersonNo.Value = oOutPreMain.OutPrePersonNo
        mtDeparmentNo.Value = oOutPreMain.DepartmentNo
        mtPreBuyerNo.Value = oOutPreMain.PreBuyerNo
        mtPreOutCustomerNo.Value = oOutPreMain.PreOutCustomerNo
        mtOutWareHouseNo.Value = oOutPreMain.WareHouseNo
        ctOutPreMainType.Value = oOutPreMain.OutPreMainType
        nmOutPreMainPkgQty.Value = oOutPreMain.OutPreMainPkgQty
        mtMakingPersonNo.Value = oOutPreMain.MakingPersonNo
        dtMakingDate.Value = oOutPreMain.MakingDate
        txtOutPreContractCode.Value = oOutPreMain.OutPreContractCode
        txtPreSendAddr.Value = oOutPreMain.PreSendAddr
        dtOrderOutDate.Value = oOutPreMain.OrderOutDate
        mtVenderContactor.Value = oOutPreMain.VenderContactor
        txtVenderTel.Value = oOutPreMain.VenderTel
        txtVenderFax.Value = oOutPreMain.VenderFax
        txtVenderEmail.Value = oOutPreMain.VenderEmail
        mtCustomerContactor.Value = oOutPreMain.CustomerContactor
        txtCustomerTel.Value = oOutPreMain.CustomerTel
        txtCustomerFax.Value = oOutPreMain.CustomerFax
        txtCustomerEmail.Value = oOutPreMain.CustomerEmail
        mtBuyAgentNo.Value = oOutPreMain.BuyAgentNo
        mtBuyAgentContactor.Value = oOutPreMain.BuyAgentContactor
        txtBuyAgentTel.Value = oOutPreMain.BuyAgentTel
        txtBuyAgentFax.Value = oOutPreMain.BuyAgentFax
        txtBuyAgentEmail.Value = oOutPreMain.BuyAgentEmail
        txtPreBuyerName.Value = oOutPreMain.PreBuyerName
        txtVenderContactorName.Value = oOutPreMain.VenderContactorName
        txtBuyAgentName.Value = oOutPreMain.BuyAgentName
        txtBuyAgentContactorName.Value = oOutPreMain.BuyAgentContactorName
        txtTruckCompanyName.Value = oOutPreMain.TruckCompanyName
        txtCustomerCode.Value = oOutPreMain.CustomerCode
        txtTransportCode.Value = oOutPreMain.TransportCode
        txtOutPreMainOrder.Value = oOutPreMain.OutPreMainOrder
        txtOutPreBarCode.Value = oOutPreMain.OutPreBarCode


    End Sub

    ''' <summary>
    ''' This hides the same header controls that ShowFrObj fills, so a barcode that is not found
    ''' shows only the grid.
    ''' </summary>
    Private Sub VisibleFalse()
        txtOutPreMainFlowNo.Visible = False
        txtOutPreMainCode.Visible = False
        dtOutPreMainDate.Visible = False
        txtOutPreMainTime.Visible = False
        nmOutPreMainQuantity.Visible = False
        ctOutPreMainStatus.Visible = False
        txtOutPreMainNote.Visible = False
        mtOutPrePersonNo.Visible = False
        mtDeparmentNo.Visible = False
        mtPreBuyerNo.Visible = False
        mtPreOutCustomerNo.Visible = False
        mtOutWareHouseNo.Visible = False
        ctOutPreMainType.Visible = False
        nmOutPreMainPkgQty.Visible = False
        mtMakingPersonNo.Visible = False
        dtMakingDate.Visible = False
        txtOutPreContractCode.Visible = False
        txtPreSendAddr.Visible = False
        dtOrderOutDate.Visible = False
        mtVenderContactor.Visible = False
        txtVenderTel.Visible = False
        txtVenderFax.Visible = False
        txtVenderEmail.Visible = False
        mtCustomerContactor.Visible = False
        txtCustomerTel.Visible = False
        txtCustomerFax.Visible = False
        txtCustomerEmail.Visible = False
        mtBuyAgentNo.Visible = False
        mtBuyAgentContactor.Visible = False
        txtBuyAgentTel.Visible = False
        txtBuyAgentFax.Visible = False
        txtBuyAgentEmail.Visible = False
        txtPreBuyerName.Visible = False
        txtVenderContactorName.Visible = False
        txtBuyAgentName.Visible = False
        txtBuyAgentContactorName.Visible = False
        txtTruckCompanyName.Visible = False
        txtCustomerCode.Visible = False
        txtTransportCode.Visible = False
        txtOutPreMainOrder.Visible = False
        txtOutPreBarCode.Visible = False

    End Sub

    ''' <summary>
    ''' This reverses VisibleFalse for the same controls and is called just before ShowFrObj fills
    ''' them.
    ''' </summary>
    Private Sub VisibleTrue()
        txtOutPreMainFlowNo.Visible = True
        txtOutPreMainCode.Visible = True
        dtOutPreMainDate.Visible = True
        txtOutPreMainTime.Visible = True
        nmOutPreMainQuantity.Visible = True
        ctOutPreMainStatus.Visible = True
        txtOutPreMainNote.Visible = True
        mtOutPrePersonNo.Visible = True
        mtDeparmentNo.Visible = True
        mtPreBuyerNo.Visible = True
        mtPreOutCustomerNo.Visible = True
        mtOutWareHouseNo.Visible = True
        ctOutPreMainType.Visible = True
        nmOutPreMainPkgQty.Visible = True
        mtMakingPersonNo.Visible = True
        dtMakingDate.Visible = True
        txtOutPreContractCode.Visible = True
        txtPreSendAddr.Visible = True
        dtOrderOutDate.Visible = True
        mtVenderContactor.Visible = True
        txtVenderTel.Visible = True
        txtVenderFax.Visible = True
        txtVenderEmail.Visible = True
        mtCustomerContactor.Visible = True
        txtCustomerTel.Visible = True
        txtCustomerFax.Visible = True
        txtCustomerEmail.Visible = True
        mtBuyAgentNo.Visible = True
        mtBuyAgentContactor.Visible = True
        txtBuyAgentTel.Visible = True
        txtBuyAgentFax.Visible = True
        txtBuyAgentEmail.Visible = True
        txtPreBuyerName.Visible = True
        txtVenderContactorName.Visible = True
        txtBuyAgentName.Visible = True
        txtBuyAgentContactorName.Visible = True
        txtTruckCompanyName.Visible = True
        txtCustomerCode.Visible = True
        txtTransportCode.Visible = True
        txtOutPreMainOrder.Visible = True
        txtOutPreBarCode.Visible = True


    End Sub

    ''' <summary>
    ''' This sets Locked on the same list of controls regardless of whether they are visible. Any
    ''' control added to ShowFrObj should be added here and to both visibility methods as well.
    ''' </summary>
    Private Sub LockTrue()
        txtOutPreMainFlowNo.Locked = True
        txtOutPreMainCode.Locked = True
        dtOutPreMainDate.Locked = True
        txtOutPreMainTime.Locked = True
        nmOutPreMainQuantity.Locked = True
        ctOutPreMainStatus.Locked = True
        txtOutPreMainNote.Locked = True
        mtOutPrePersonNo.Locked = True
        mtDeparmentNo.Locked = True
        mtPreBuyerNo.Locked = True
        mtPreOutCustomerNo.Locked = True
        mtOutWareHouseNo.Locked = True
        ctOutPreMainType.Locked = True
        nmOutPreMainPkgQty.Locked = True
        mtMakingPersonNo.Locked = True
        dtMakingDate.Locked = True
        txtOutPreContractCode.Locked = True
        txtPreSendAddr.Locked = True
        dtOrderOutDate.Locked = True
        mtVenderContactor.Locked = True
        txtVenderTel.Locked = True
        txtVenderFax.Locked = True
        txtVenderEmail.Locked = True
        mtCustomerContactor.Locked = True
        txtCustomerTel.Locked = True
        txtCustomerFax.Locked = True
        txtCustomerEmail.Locked = True
        mtBuyAgentNo.Locked = True
        mtBuyAgentContactor.Locked = True
        txtBuyAgentTel.Locked = True
        txtBuyAgentFax.Locked = True
        txtBuyAgentEmail.Locked = True
        txtPreBuyerName.Locked = True
        txtVenderContactorName.Locked = True
        txtBuyAgentName.Locked = True
        txtBuyAgentContactorName.Locked = True
        txtTruckCompanyName.Locked = True
        txtCustomerCode.Locked = True
        txtTransportCode.Locked = True
        txtOutPreMainOrder.Locked = True
        txtOutPreBarCode.Locked = True

    End Sub

End Class
