' Shows the forms listed in the SysFormList table of two databases side by side so they can be
' compared. On load, both connection boxes get the main service's first connection string and the
' left list is filled. BtnConn opens the compare connection, attaches it and oArray to
' g_objservice_Compare, and fills the right list. The checkbox rewrites FrameIndex on both
' databases and refills both lists, filtered or unfiltered, through InitFormList.
Imports ADODB
Imports CalvoBex


Public Class frmCompareFormList

    Private Sub frmCompareFormList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strConn As String = g_objservice.Sys_ConnString(0)

        txtConn.Text = strConn
        txtConnCompare.Text = strConn

        Me.InitFormList(g_objservice, Me.cboForm, "")
    End Sub

    '初始化Form下拉菜单
    Private Sub InitFormList(ByVal oSvc As SysServer, ByVal cboMyForm As ListBox, ByVal strAttSQL As String)
        Dim oRec As ADODB.Recordset
        Dim strSql As String
        Dim strForm As String
        Dim ftype As Double

        ' strAttSQL is merged in through SB_AddSQLString before the ordering clause, so callers
        ' pass a fragment such as " And FrameIndex>0".
        strSql = "Select * From SysFormList"
        strSql = g_objservice.SB_AddSQLString(strSql, strAttSQL)
        strSql = strSql & " Order By FormListIndex"

        oRec = oSvc.DB_ExecSelectSQL(strSql, False)

        cboMyForm.Items.Clear()

        Do While oRec.EOF = False
            strForm = ""
            ftype = g_objservice.SB_MyVal(oRec.Fields("FormType").Value)
            If ftype = 0 Then
                strForm = "(一览) "
            ElseIf ftype = 1 Then
                strForm = "(检索) "
            ElseIf ftype = 2 Then
                strForm = "(输入) "
            End If
            ' Each entry is the index padded to two digits, a slash and the trimmed name; for
            ' example, index 7 named "Order" gives "07/Order".
            cboMyForm.Items.Add(Format(g_objservice.SB_MyVal(oRec.Fields("FormListIndex").Value), "00") & _
                "/" & Trim(g_objservice.SB_MyTrim(oRec.Fields("FormName").Value)))
            oRec.MoveNext()
        Loop
        oRec.Close()

        '显示两边行数
        lblRows.Text = "左：" & cboForm.Items.Count & " 右：" & cboFormCompare.Items.Count
    End Sub

    '连接比较数据库
    Private Sub BtnConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConn.Click
        Dim strConn As String = Me.txtConnCompare.Text()

        If strConn.Length = 0 Then
            Exit Sub
        End If

        ' The new connection is opened first, so a failed open leaves the earlier one open and in use.
        Dim oNewConn As New ADODB.Connection
        oNewConn.Open(strConn, "", "", -1)
        If oConn_Compare.State = 1 Then oConn_Compare.Close()
        oConn_Compare = oNewConn

        '初始化数组
        oArray.InitArrayFrmDB(True, 0)

        ' The service is pointed at the new connection before InitFormList runs, so the right list
        ' is read from the compare database.
        g_objservice_Compare.DBConnection() = oConn_Compare

        g_objservice_Compare.GlobalArray = oArray

        Me.InitFormList(g_objservice_Compare, Me.cboFormCompare, "")
    End Sub

    Private Sub chkBtn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBtn.CheckedChanged
        If Me.chkBtn.Checked = True Then
            Dim strSQl As String

            ' FrameIndex is overwritten on both databases with each form's count of SysFormListBtn
            ' rows; forms with no buttons get 0 and drop out of the filtered lists below.
            strSQl = "Update SysFormList Set FrameIndex=" & _
                    "(Select Count(*) From SysFormListBtn Where FormListIndex=SysFormList.FormListIndex)"
            g_objservice.DB_ExecUpdateSQL(strSQl, False)
            g_objservice_Compare.DB_ExecUpdateSQL(strSQl, False)

            Me.InitFormList(g_objservice, Me.cboForm, " And FrameIndex>0")
            Me.InitFormList(g_objservice_Compare, Me.cboFormCompare, " And FrameIndex>0")
        Else
            ' Unchecking only reloads both lists unfiltered; the FrameIndex values written earlier
            ' stay in the tables.
            Me.InitFormList(g_objservice, Me.cboForm, "")
            Me.InitFormList(g_objservice_Compare, Me.cboFormCompare, "")
        End If
    End Sub

End Class
