' Checks that a voucher entry fills in every auxiliary item its finance item requires. It reads
' the active MTFinItem row for the fee type and tests six requirement flags in a fixed order. The
' first required item left blank ends the check with False and a message in the ByRef argument.
Imports System.Data.SqlClient
Imports CalvoBex

Public Class FinVoucherFee
    Inherits LanleTec.FinVoucherFee

    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    Public Shared Function ChangeLoad(ByVal G_objService As SysServer, ByVal FinFeeTypeNo As String, _
                                       ByVal VouDepartmentNo As String, ByVal VouSessionNo As String, _
                                       ByVal VouUserNo As String, ByVal VouCostCenterNo As String, ByVal VouObjectNo As String, ByVal FinItemProjectType As Integer, _
                                       Optional ByRef strErrorMsg As String = "") As Boolean

        Dim strSQL As String
        Dim objRsItem As DataTable
        ' Single quotes are doubled so that an apostrophe in the fee type number stays inside the
        ' SQL literal.
        strSQL = " Select  * from MTFinItem where validflag=1 and FinItemNo='" & Replace(FinFeeTypeNo, "'", "''") & "'"
        objRsItem = G_objService.DB_ExecSelectSQLTable(strSQL)
        ' If no table comes back, or no valid row matches, every check is skipped and the method
        ' returns True.
        If Not objRsItem Is Nothing Then
            If objRsItem.Rows.Count > 0 Then
                ' Val gives 0 for an empty or non-numeric flag, so only a flag of 1 makes the item
                ' required. For example, flag "1" with VouDepartmentNo "" fails here.
                If Val(objRsItem.Rows(0)("FinItemDepartmentFlag").ToString) = 1 And VouDepartmentNo = "" Then  ''分公司
                    strErrorMsg = "请填写分公司辅助项!"
                    Return False
                End If
                If Val(objRsItem.Rows(0)("FinItemSessionFlag").ToString) = 1 And VouSessionNo = "" Then  ''部门
                    strErrorMsg = "请填写部门辅助项!"
                    Return False
                End If
                If Val(objRsItem.Rows(0)("FinItemUserFlag").ToString) = 1 And VouUserNo = "" Then  ''人员
                    strErrorMsg = "请填写人员辅助项!"
                    Return False
                End If
                If Val(objRsItem.Rows(0)("FinItemCostCenterFlag").ToString) = 1 And VouCostCenterNo = "" Then  ''利润中心
                    strErrorMsg = "请填写利润中心辅助项!"
                    Return False
                End If
                If Val(objRsItem.Rows(0)("FinItemObjectFlag").ToString) = 1 And VouObjectNo = "" Then  ''往来
                    strErrorMsg = "请填写往来辅助项!"
                    Return False
                End If
                ' A project type of 0 counts as no project given.
                If Val(objRsItem.Rows(0)("FinItemProjectFlag").ToString) = 1 And FinItemProjectType = 0 Then  ''项目
                    strErrorMsg = "请填写项目辅助项!"
                    Return False
                End If
            End If
        End If
        ' strErrorMsg is left unchanged on success.
        Return True
    End Function


End Class
