' Loads the order bill whose ID comes from the OBLID request value, with its customer name and
' picture paths, into a DataTable bound to the page's repeater, and shows the row count. Each bill
' row from the first query gets a second query for its pictures, and the picture paths are joined
' into one string in that row.
Imports System.Web
Imports CalvoBex
Imports SelriLio
Imports System.Web.UI.WebControls

Partial Public Class QueryInMainPicResult1
    Inherits SysPageBase

    Protected strOpenID As String

    Protected strInMainFlowNo As String

    Public strErrorMsg As String

    Private Sub QueryInMainPicResult1_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Login checking is switched off during Init, so it is already off by the time the Load
        ' handler runs.
        Me.m_bCheckLogin = False
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.strOpenID = Request("OpenID")

        Dim ck As HttpCookie = Request.Cookies("SyriTec")

        Dim lFromType As Integer
        Dim lOBLID As Integer
        Dim lHBLID As Integer
        Dim lOutID As Integer
        Dim lInnerType As Integer
        Dim strObjNo As String

        lFromType = G_objService.SB_MyVal(Me.Request("FromType"))
        lOBLID = G_objService.SB_MyVal(Me.Request("OBLID"))
        lHBLID = G_objService.SB_MyVal(Me.Request("HBLID"))

        lOutID = G_objService.SB_MyVal(Me.Request("OutID"))
        lInnerType = G_objService.SB_MyVal(Me.Request("InnerType"))

        strObjNo = G_objService.SB_MyTrim(Me.Request("ObjNo"))

        Dim rsTemp As ADODB.Recordset

        Dim tabNewDo As DataTable

        tabNewDo = New DataTable()


        ' The table is built by hand because each row carries a joined picture list that neither
        ' recordset gives on its own.
        tabNewDo.Columns.Add("InMainID", Type.GetType("System.Int32"))
        tabNewDo.Columns.Add("Customer", Type.GetType("System.String"))
        tabNewDo.Columns.Add("Pics", Type.GetType("System.String"))

        ' "*=" is the old SQL Server left-outer-join form, so a bill whose customer number has no
        ' MTObject match still returns a row, with a null ObjectNameC.
        rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillID,ObjectNameC from SvcOrderBill,SvcOrderCustomer,MTObject Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderCustomer.CustomerNo*=MTObject.ObjectNo And SvcOrderBill.OrderBillID=" & lOBLID & "", False)
        While (rsTemp.EOF = False)
            Dim dr As DataRow
            dr = tabNewDo.NewRow()
            dr("InMainID") = rsTemp.Fields("OrderBillID").Value
            dr("Customer") = rsTemp.Fields("ObjectNameC").Value
            Dim rsPic As ADODB.Recordset

            Dim sPic As New System.Text.StringBuilder
            ' Pictures are selected by lOBLID, the requested bill, so every result row gets that
            ' bill's full picture list.
            rsPic = G_objService.DB_ExecSelectSQL("select PicPath from SvcOrderPic where OrderBillID=" & lOBLID, False)
            While (rsPic.EOF = False)
                ' AppendLine puts a line break after each ";". Two pictures a.jpg and b.jpg become
                ' "a.jpg;", a break, "b.jpg;", a break. A bill with no pictures leaves the builder
                ' empty.
                sPic.AppendLine(rsPic.Fields("PicPath").Value & ";")
                rsPic.MoveNext()
            End While
            dr("Pics") = sPic

            tabNewDo.Rows.Add(dr)


            rsTemp.MoveNext()
        End While

        labRecordCount.Text = tabNewDo.Rows.Count
        rDataList.DataSource = tabNewDo
        rDataList.DataBind()

    End Sub

    ''' <summary>
    ''' Protected so the page markup can call it. Returns the system value stored under key 10209.
    ''' </summary>
    Protected Function GetPath() As String
        Return G_objService.DB_GetSystemValue(10209)
    End Function
End Class
