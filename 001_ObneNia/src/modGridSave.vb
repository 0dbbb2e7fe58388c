''' <summary>
''' Grid-entry pages: copies one CtlGridEdit row onto a business object, column by column, into each
''' writable property of the same name; empty cells leave the property as it is.
''' </summary>
Module modGridSave
    Public Sub GridRowToObj(ByVal oGrid As WelraVio.CustomControls.CtlGridEdit, ByVal lRow As Integer, ByVal oObj As Object)
        For Each oProp As System.Reflection.PropertyInfo In oObj.GetType.GetProperties()
            Dim lCol As Integer = oGrid.CvtColNameToIdx(oProp.Name)
            If lCol < 0 OrElse Not oProp.CanWrite OrElse oProp.GetIndexParameters.Length > 0 Then Continue For
            Dim oValue As Object = oGrid.CellData(lRow, lCol)
            If oValue Is Nothing OrElse IsDBNull(oValue) OrElse CStr(oValue).Length = 0 Then Continue For
            CallByName(oObj, oProp.Name, CallType.Let, oValue)
        Next
    End Sub
End Module
