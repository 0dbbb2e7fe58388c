' Makes sure an object has a TsObjDepartment row for every department in MTDepartment, inserting
' only the ones it lacks.
Imports LanleTec

Public Class TsObjDepartment
    Inherits LanleTec.TsObjDepartment
    '整理数据，处理多个部门
    Public Function MakeAllBranch(ByVal strMyObjectNo As String, ByVal strMyIDs As String) As Boolean
        Dim strsql As String

        Dim otbMissing As DataTable
        Dim otbAllBranch As DataTable
        Dim oCurrBranch As List(Of String) = Nothing '已有的部门

        strsql = "select DepartmentNo  from TsObjDepartment where ObjectNo='" & Replace(strMyObjectNo, "'", "''") & "'"
        otbMissing = Me.G_objService.DB_ExecSelectSQLTable(strsql, False)

        ' Department numbers already linked to the object; for example, existing D1 against all of
        ' D1, D2, D3 leads to inserting D2 and D3.
        oCurrBranch = (From ll1 In otbMissing Select ll1.Field(Of String)("DepartmentNo")).ToList()

        strsql = "select DepartmentNo from MTDepartment "
        otbAllBranch = Me.G_objService.DB_ExecSelectSQLTable(strsql, False)
        For Each dr As DataRow In otbAllBranch.Rows
            If Not oCurrBranch Is Nothing Then
                If oCurrBranch.Contains(dr("DepartmentNo")) Then
                    Continue For
                End If
            End If
            ' The instance itself is cleared and reused as each new row, so after the loop its
            ' fields hold the last inserted department.
            Me.ClearData(False)
            Me.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Saved
            Me.DepartmentNo = dr("DepartmentNo")
            Me.MakingDate = Now()
            Me.ValidFlag = 1
            Me.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            Me.ObjectNo = strMyObjectNo
            Me.SaveToDB()
        Next
        Return True
    End Function

End Class
