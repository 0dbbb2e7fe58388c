Imports CalvoBex
Imports AWSvcMain
Partial Public Class TMSOrderStatusType2
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' oNode is loaded from the database on every request so the lock checks below see its flags;
    ''' the controls are filled from it only on the first request.
    ''' </summary>
    Public oNode As New SvcOrderNode
    Public lMainKey As Integer = 0

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' MainKey is the order bill ID from the query string; a value of 0 or less skips the
        ' lookup and leaves the form empty.
        Me.lMainKey = CInt(G_objService.SB_MyVal(Request.Item("MainKey")))
        Me.oNode.SetService(G_objService)
            If Me.lMainKey > 0 Then
                ' The key is an Integer passed through CStr, so only digits reach the SQL. Only
                ' the first matching node row is used, and no row leaves the controls unfilled.
                Dim sSql As String = "select OrderNodeID from SvcOrderNode where OrderBillID=" + CStr(Me.lMainKey)
                Dim tb As System.Data.DataTable = G_objService.DB_ExecSelectSQLTable(sSql, False)
                If tb.Rows.Count > 0 Then
                    If Me.oNode.LoadFromDB(CInt(tb.Rows(0)("OrderNodeID"))) AndAlso Not IsPostBack Then ShowFrObj()
                End If
            End If

        ' Any milestone whose flag is still 0 gets a locked control. This runs on every request,
        ' so only milestones already set stay editable.
        If Me.oNode.OrderNode1Flag = 0 Then Me.ctOrderNode1Flag.Locked = True
        If Me.oNode.OrderNode2Flag = 0 Then Me.ctOrderNode2Flag.Locked = True
        If Me.oNode.OrderNode3Flag = 0 Then Me.ctOrderNode3Flag.Locked = True
        If Me.oNode.OrderNode4Flag = 0 Then Me.ctOrderNode4Flag.Locked = True
        If Me.oNode.OrderNode5Flag = 0 Then Me.ctOrderNode5Flag.Locked = True
        If Me.oNode.OrderNode6Flag = 0 Then Me.ctOrderNode6Flag.Locked = True
        If Me.oNode.OrderNode7Flag = 0 Then Me.ctOrderNode7Flag.Locked = True
        If Me.oNode.OrderNode9Flag = 0 Then Me.ctOrderNode9Flag.Locked = True
        If Me.oNode.OrderNode10Flag = 0 Then Me.ctOrderNode10Flag.Locked = True

        ' The button text and tooltip come from field captions 7004008 and 7004009 and are
        ' reapplied on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub
    '保存节点标志:按订单重新装载节点后写回
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim tb As System.Data.DataTable = G_objService.DB_ExecSelectSQLTable("select OrderNodeID from SvcOrderNode where OrderBillID=" + CStr(Me.lMainKey), False)
        If tb.Rows.Count > 0 AndAlso Me.oNode.LoadFromDB(CInt(tb.Rows(0)("OrderNodeID"))) Then
            SaveToObj()
            If Me.oNode.SaveToDB() Then Exit Sub
        End If
        m_strErrorMsg = "Save Data Error!" & Me.oNode.ErrorMessage
    End Sub
    Private Sub ShowFrObj()
        Me.ctOrderNode1Flag.Value = Me.oNode.OrderNode1Flag
        Me.ctOrderNode2Flag.Value = Me.oNode.OrderNode2Flag
        Me.ctOrderNode3Flag.Value = Me.oNode.OrderNode3Flag
        Me.ctOrderNode4Flag.Value = Me.oNode.OrderNode4Flag
        Me.ctOrderNode5Flag.Value = Me.oNode.OrderNode5Flag
        Me.ctOrderNode6Flag.Value = Me.oNode.OrderNode6Flag
        Me.ctOrderNode7Flag.Value = Me.oNode.OrderNode7Flag
        Me.ctOrderNode9Flag.Value = Me.oNode.OrderNode9Flag
        Me.ctOrderNode10Flag.Value = Me.oNode.OrderNode10Flag
    End Sub
    ''' <summary>
    ''' Copies the nine flag controls back into oNode without saving; the object must be loaded
    ''' first or the flags land on an empty node.
    ''' </summary>
    Private Sub SaveToObj()
        Me.oNode.OrderNode1Flag = Me.ctOrderNode1Flag.Value
        Me.oNode.OrderNode2Flag = Me.ctOrderNode2Flag.Value
        Me.oNode.OrderNode3Flag = Me.ctOrderNode3Flag.Value
        Me.oNode.OrderNode4Flag = Me.ctOrderNode4Flag.Value
        Me.oNode.OrderNode5Flag = Me.ctOrderNode5Flag.Value
        Me.oNode.OrderNode6Flag = Me.ctOrderNode6Flag.Value
        Me.oNode.OrderNode7Flag = Me.ctOrderNode7Flag.Value
        Me.oNode.OrderNode9Flag = Me.ctOrderNode9Flag.Value
        Me.oNode.OrderNode10Flag = Me.ctOrderNode10Flag.Value
    End Sub
    Private Sub PrvCheck()

    End Sub

End Class
