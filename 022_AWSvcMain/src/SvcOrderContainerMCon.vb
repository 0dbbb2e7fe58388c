Imports ADODB

Partial Public Class SvcOrderContainer

    ''' <summary>
    ''' 集装箱主档: links the container to its ConMCon row. An ID above 0 is taken as given; otherwise the
    ''' row with this container code is looked up, and without a code or a row the link stays as it is.
    ''' </summary>
    Private Sub MakeConMCon(ByVal lMConID As Integer)
        If lMConID > 0 Then
            lConMConID = lMConID
            Exit Sub
        End If
        If Len(Trim(strContainerCode)) = 0 Then Exit Sub
        Dim cmdSel As New ADODB.Command
        cmdSel.ActiveConnection = G_objService.DBConnection
        cmdSel.CommandText = "Select ConMConID From ConMCon Where ContainerCode=?"
        cmdSel.Parameters.Append(cmdSel.CreateParameter("@ContainerCode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Trim(strContainerCode)))
        Dim rs As Recordset = cmdSel.Execute()
        If Not rs.EOF Then lConMConID = G_objService.SB_MyVal(rs.Fields("ConMConID").Value)
        rs.Close()
    End Sub

End Class
