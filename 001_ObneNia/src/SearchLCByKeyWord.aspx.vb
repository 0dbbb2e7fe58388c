Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ADODB
Imports System.Data.OleDb
Imports System.Data

''' <summary>
''' Reads Type, FromType, CargoNo and Title from the request; Page_Load and ImgBtnSearch_Click pick
''' which of the three DataLists is filled and shown.
''' </summary>
Public Class SearchLCByKeyWord
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Counts result rows in SetDataByCargo and SetDataByCustomer; it is never reset there, so two
    ''' searches in one request add up.
    ''' </summary>
    Public xuhao As Integer = 0
    ''' <summary>
    ''' Assigned from the trimmed Type parameter: 1 searches by cargo number, 2 by customer number,
    ''' 4 lists warehouses.
    ''' </summary>
    Public lType As Integer
    Public strTitle As String = ""
    Public strKeyWords As String = ""
    ''' <summary>
    ''' A value of 10 runs the cargo search straight from the CargoNo parameter.
    ''' </summary>
    Public lFromType As Integer
    Public strCargoNo As String = ""

    ''' <summary>
    ''' Runs on postbacks too, before ImgBtnSearch_Click; with FromType 10 it refills the textbox
    ''' from CargoNo each time, so the click handler then reads that value.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lType = G_objService.SB_MyTrim(Request("Type"))
        strTitle = G_objService.SB_MyTrim(Request("Title"))
        lFromType = G_objService.SB_MyVal(Request("FromType"))
        strKeyWords = G_objService.SB_MyTrim(Request("CargoNo"))
        If lFromType = 10 Then
            txtKeyWords.Text = strKeyWords
            SetDataByCargo(strKeyWords)
            DataList1.Visible = True
            DataList2.Visible = False
        Else
            strKeyWords = txtKeyWords.Text
            DataList1.Visible = False
            DataList2.Visible = False
            If lType = 4 Then
                table1.Visible = False
                SetDataByWareHouse()
                ' The only place DataList3 is made visible; other paths leave its visibility
                ' unchanged.
                DataList3.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Type values other than 1 and 2 leave the lists as Page_Load set them.
    ''' </summary>
    Protected Sub ImgBtnSearch_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles ImgBtnSearch.Click
        lType = G_objService.SB_MyTrim(Request("Type"))
        strKeyWords = txtKeyWords.Text
        If lType = 1 Then
            SetDataByCargo(strKeyWords)
            DataList1.Visible = True
            DataList2.Visible = False
        ElseIf lType = 2 Then
            SetDataByCustomer(strKeyWords)
            DataList1.Visible = False
            DataList2.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Totals remaining pieces and packages per warehouse for one cargo number, counting only item
    ''' lines and pallet lines with stock still left, and binds the result to DataList1.
    ''' </summary>
    Public Sub SetDataByCargo(ByVal strKey As String)
        Dim objRight As System.Data.OleDb.OleDbCommand
        Dim strSQL As String = ""
        strSQL = "Select MTWareHouse.WareHouseNo,MTWareHouse.WareHouseNameC,WMSInItem.InItemCargoName,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        ' PalletCount counts distinct pallets, as the customer search does.
        strSQL = strSQL & "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPallet.PalletID) as PalletCount "
        strSQL = strSQL & "from WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInItem.InItemID=WMSPalletDtl.InItemID "
        strSQL = strSQL & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        strSQL = strSQL & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 and "
        ' Doubling single quotes keeps the key inside the SQL literal, e.g. AB'1 becomes 'AB''1'.
        strSQL = strSQL & "WMSInItem.InItemCargoNo='" & Replace(strKey, "'", "''") & "' "
        strSQL = strSQL & "group by MTWareHouse.WareHouseNo,MTWareHouse.WareHouseNameC,WMSInItem.InItemCargoName"

        ' On the FromType 10 path Page_Load has already copied CargoNo into the textbox.
        strKeyWords = txtKeyWords.Text
        Dim mRs As ADODB.Recordset
        ' The recordset only counts rows into xuhao; the same query runs again below to fill the
        ' DataList.
        mRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        While mRs.EOF = False
            xuhao = xuhao + 1
            mRs.MoveNext()
        End While

        Dim myDT As New DataTable
        Dim myConnection As OleDbConnection
        myConnection = New OleDbConnection(G_objService.Sys_ConnString(0))
        ' An Open failure is swallowed; Fill opens a closed connection itself, so the error
        ' reappears there.
        Try
            myConnection.Open()
        Catch ex As Exception
        End Try


        objRight = New OleDb.OleDbCommand
        objRight.Connection = myConnection
        objRight.CommandType = CommandType.Text
        objRight.CommandText = strSQL


        Dim ResDtlAdapter As New System.Data.OleDb.OleDbDataAdapter
        ResDtlAdapter.SelectCommand = objRight
        Dim ResDtlDs As New DataSet
        ' The DataList binds to the DataSet's first table, here named PicPath.
        Try
            ResDtlAdapter.Fill(ResDtlDs, "PicPath")
        Finally
            myConnection.Close()
        End Try
        DataList1.DataSource = ResDtlDs
        DataList1.DataBind()
    End Sub
    ''' <summary>
    ''' Like SetDataByCargo but matches WMSInMain.InCustomerNo, also requires the inbound order to
    ''' have stock left, groups by customer name and binds to DataList2.
    ''' </summary>
    Public Sub SetDataByCustomer(ByVal strKey As String)
        Dim objRight As System.Data.OleDb.OleDbCommand
        Dim strSQL As String = ""
        strSQL = "Select MTWareHouse.WareHouseNo,MTWareHouse.WareHouseNameC,MTObject.ObjectNameC,sum(WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty) as PcsQty,"
        strSQL = strSQL & "sum(WMSPalletDtl.PackageQty-WMSPalletDtl.OutPkgQty) as PkgQty,count(DISTINCT WMSPallet.PalletID) as PalletCount "
        strSQL = strSQL & "from MTObject,WMSInMain,WMSInItem,WMSPalletDtl,WMSPallet,MTLocation,MTWareHouse where WMSInMain.InCustomerNo=MTObject.ObjectNo "
        strSQL = strSQL & "and WMSInMain.InMainID=WMSInItem.InMainID And WMSInItem.InItemID=WMSPalletDtl.InItemID "
        strSQL = strSQL & "and WMSPalletDtl.PalletID=WMSPallet.PalletID and WMSPallet.PalletID=MTLocation.PalletID and MTLocation.FatherNo=MTWareHouse.WareHouseNo "
        strSQL = strSQL & "and (WMSInItem.InItemQty-WMSInItem.InItemOutQty)>0 and (WMSPalletDtl.PalletInCount-WMSPalletDtl.OutPcsQty)>0 "
        strSQL = strSQL & "and (WMSInMain.InMainQty-WMSInMain.InMainOutQty)>0 and WMSInMain.InCustomerNo='" & Replace(strKey, "'", "''") & "' "
        strSQL = strSQL & "group by MTWareHouse.WareHouseNo,MTWareHouse.WareHouseNameC,MTObject.ObjectNameC"
        Dim mRs As ADODB.Recordset
        mRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        While mRs.EOF = False
            xuhao = xuhao + 1
            mRs.MoveNext()
        End While

        Dim myDT As New DataTable
        Dim myConnection As OleDbConnection
        myConnection = New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            myConnection.Open()
        Catch ex As Exception
        End Try


        objRight = New OleDb.OleDbCommand
        objRight.Connection = myConnection
        objRight.CommandType = CommandType.Text
        objRight.CommandText = strSQL


        Dim ResDtlAdapter As New System.Data.OleDb.OleDbDataAdapter
        ResDtlAdapter.SelectCommand = objRight
        Dim ResDtlDs As New DataSet
        Try
            ResDtlAdapter.Fill(ResDtlDs, "PicPath")
        Finally
            myConnection.Close()
        End Try
        DataList2.DataSource = ResDtlDs
        DataList2.DataBind()
    End Sub
    ''' <summary>
    ''' Lists each warehouse that has at least one MTLocation row, once per warehouse and ordered by
    ''' WareHouseNo, into DataList3.
    ''' </summary>
    Public Sub SetDataByWareHouse()
        Dim objRight As System.Data.OleDb.OleDbCommand
        Dim strSQL = "select wh.WareHouseNo,wh.WareHouseNameC from mtlocation ml inner join MTWareHouse wh on ml.fatherno=wh.warehouseno group by wh.warehousenamec,wh.WareHouseNo order by wh.WareHouseNo"
        Dim mRs As ADODB.Recordset
        mRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        Dim myDT As New DataTable
        Dim myConnection As OleDbConnection
        myConnection = New OleDbConnection(G_objService.Sys_ConnString(0))
        Try
            myConnection.Open()
        Catch ex As Exception
        End Try


        objRight = New OleDb.OleDbCommand
        objRight.Connection = myConnection
        objRight.CommandType = CommandType.Text
        objRight.CommandText = strSQL


        Dim ResDtlAdapter As New System.Data.OleDb.OleDbDataAdapter
        ResDtlAdapter.SelectCommand = objRight
        Dim ResDtlDs As New DataSet
        Try
            ResDtlAdapter.Fill(ResDtlDs, "PicPath")
        Finally
            myConnection.Close()
        End Try
        DataList3.DataSource = ResDtlDs
        DataList3.DataBind()
    End Sub

End Class
