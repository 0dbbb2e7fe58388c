''' <summary>
''' Builds a per-category lock summary of the SvcHBill records on postback and binds it to the list
''' control. Page_Load reads the AttSQL query string and the query control's conditions, and appends
''' both to a grouped SELECT. The SELECT counts bills per AirSeaType/ImExType pair: total, locked
''' (MBLCloseFlag=1) and unlocked (MBLCloseFlag=0). A Total row is added, and the result goes to
''' CtlListViewMy1 together with the caption string built up in strCaption.
''' </summary>
Public Class FMSLockSheet
    Inherits WelraVio.SysPageBase
    Private strCaption As String '表头内容
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '画面主处理。
        Dim SQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL")) '外部传入进入的查询SQL，一般为条件
        ' A missing or non-positive QueryIndex leaves the query control's own index unchanged.
        Dim QueryIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        If QueryIndex > 0 Then Me.CtlQuery1.QryIdx = QueryIndex
        Me.CtlListViewMy1.DoNewUpdate = 936
        strCaption = "海空运[1000/0],进出口[1000/0],总票数[1500/1],已锁单[1500/1],未锁单[1500/1]"
        ' On the first request nothing is queried and the grid stays idle until a postback.
        If IsPostBack = False Then
            Me.CtlListViewMy1.Running = False
        Else
            Dim Dt As DataTable = Nothing
            ' Both condition strings are placed raw after the fixed WHERE clause, so each must
            ' start with a connective such as "and" to keep the SQL valid.
            If Me.CtlQuery1.GetQrySQL.Length > 0 Then SQL = SQL & Me.CtlQuery1.GetQrySQL '合并已加的查询条件SQL

            Dt = New DataTable
            ' AirSeaType 0 maps to 海运, 3 to 跨流程 and any other value to 空运. For example, a group
            ' with AirSeaType=1 and ImExType=1 shows as 空运/进口. A bill whose MBLCloseFlag is
            ' neither 0 nor 1 counts toward the total only.
            Dim HQL As String = "select (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end )," & _
                "(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end)," & _
                "count(ImExType),sum(case when MBLCloseFlag=1 then 1 else 0 end),sum(case when MBLCloseFlag=0 then 1 else 0 end) "
            HQL = HQL & "from SvcHBill where SvcHBill.HBillID>0 and SvcHBill.DeleteFlag=0 and AirSeaType<>-1 " & SQL & ""
            HQL = HQL & "  group by SvcHBill.AirSeaType,SvcHBill.ImExType order by AirSeaType,ImExType"
            Dt = G_objService.DB_ExecSelectSQLTable(HQL, False)

            Dim xx As String = "海运-出口/海运-进口/空运-进口/空运-出口/跨流程-单项报关/跨流程-单项仓储/跨流程-单项内贸"
            ' These seven caption entries are appended on every postback, whether or not the query
            ' returned rows.
            xx.Split("/"c).ToList.ForEach(Sub(y) '加入全部字符
                                              If y <> "" Then
                                                  strCaption = strCaption & ",[" & y & "][0/0/0/0]"
                                              End If
                                          End Sub)
            ' Sums columns 2–4 through SB_MyVal. For example, groups with 4 and 6 bills give a
            ' Total of 10.
            If Dt.Rows.Count > 0 Then
                Dim newrow As DataRow = Dt.NewRow()
                newrow(0) = "Total:"
                newrow(1) = ""
                newrow(2) = Dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(2)))
                newrow(3) = Dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(3)))
                newrow(4) = Dt.AsEnumerable().Sum(Function(r) G_objService.SB_MyVal(r(4)))
                Dt.Rows.Add(newrow)

                Me.CtlListViewMy1.SetData(Dt, True)

            Else
                Me.CtlListViewMy1.Running = False

            End If
        End If
        ' The caption is assigned on every request, so the first load also shows the headers.
        Me.CtlListViewMy1.CaptionString = strCaption
    End Sub


End Class
