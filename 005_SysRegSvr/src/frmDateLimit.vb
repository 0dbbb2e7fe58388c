''' <summary>
''' Lets the user choose an end date and register a day-count limit. On load, it shows today, an end
''' date three months ahead and the days until then, and decodes the stored "days,date" setting
''' (parameter 500000003) into its expiry date. Set writes "days,today" through parameter 500000002
''' and closes the form only when the service returns "TRUE".
''' </summary>
Public Class frmDateLimit

    Private Sub frmDateLimit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.txtCurrentDate.Text = Format(Today, "yyyy-MM-dd")
        Me.dtDateTo.Value = DateAdd(DateInterval.Month, 3, Today)
        Me.txtDays.Text = DateDiff(DateInterval.Day, Today, Me.dtDateTo.Value)

        Dim strInfo As String
        strInfo = G_objService.Sys_GetSysPara(500000003, 0, "", "")

        ' Item 1 is a day count and item 2 a start date, so "90,<date>" shows that date plus 90
        ' days.
        Me.txtInitDate.Text = DateAdd(DateInterval.Day, Val(G_objService.SB_SeperateGetItem(strInfo, 1, ",")), G_objService.DB_MyDate(G_objService.SB_SeperateGetItem(strInfo, 2, ",")))
        Me.txtInitMakeDate.Text = "设置:" & G_objService.SB_SeperateGetItem(strInfo, 2, ",") & "  " & G_objService.SB_SeperateGetItem(strInfo, 1, ",") & "天"
    End Sub

    Private Sub BtnSet_Click(sender As Object, e As EventArgs) Handles BtnSet.Click
        ' Val returns 0 for blank or non-numeric text, so empty input or an end date not after
        ' today is rejected here.
        If Val(Me.txtDays.Text) < 1 Then
            MsgBox("限制日期设置错误，请检查日期设置!")
            Exit Sub
        End If
        Dim strInfo As String
        ' Days come first and the date second, the same order Load splits them in.
        strInfo = Val(Me.txtDays.Text) & "," & Format(Today, "yyyy-MM-dd")
        If G_objService.Sys_GetSysPara(500000002, 0, "", strInfo) = "TRUE" Then
            MsgBox("程序日期限制注册成功完成!")
            Me.Close()
        Else
            MsgBox("程序日期限制注册失败!请检查数据连接等参数信息!")
        End If

    End Sub

    Private Sub dtDateTo_ValueChanged(sender As Object, e As EventArgs) Handles dtDateTo.ValueChanged
        ' This also fires when Load assigns the default end date, so the day count follows every
        ' change to the picker.
        Me.txtDays.Text = DateDiff(DateInterval.Day, Today, Me.dtDateTo.Value)
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub
End Class
