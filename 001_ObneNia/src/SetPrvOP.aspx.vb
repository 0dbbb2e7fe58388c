' Lists each valid form-list button that has a permission slot and shows whether the privilege
' record for this page's key ID grants it. Page_Load loads that record, reads each button's value
' index and bit index, and ANDs the stored value with 2 raised to the bit index. It then hands the
' resulting seven-column table to the list view.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Partial Public Class SetPrvOP
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    Private lPrvFromIdx As Integer = -1 '功能权限FromIndex
    Private lPrvValue As PrvFormOperatorConstants = PrvFormOperatorConstants.PREV_CTL_CANADDNEW '功能权限FormValuex
    Public strAttSQL As String = ""
    Public oData As New DataTable
    Public oRow As DataRow
    Public lPrvID As Integer

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oRs As ADODB.Recordset
        lPrvID = m_lKeyID
        Dim oPrv As New Fennoza.AWSysPrevlige.SysPrevilige
        oPrv.SetService(G_objService)
        oPrv.LoadFromDB(lPrvID)
        ' Columns are named "1" to "7", and rows are filled by these string keys; the caption
        ' string below describes them in the same order.
        For i As Integer = 1 To 7
            oData.Columns.Add(CStr(i))
        Next
        ' Both index filters keep negative indexes out, so GetPreviligeValue is only called with a
        ' bit index of zero or more.
        oRs = G_objService.DB_ExecSelectSQL("Select FormListBtnID,BtnCaption,PrvBtnValIdx,PrvBtnBitIdx From SysFormListBtn Where ValidFlag=1 And PrvBtnValIdx>=0 And PrvBtnBitIdx>=0 Order By FormListIndex,OrderIdx", False)
        While Not oRs.EOF
            oRow = oData.NewRow
            oData.Rows.Add(oRow)
            oRow("1") = G_objService.SB_MyTrim(oRs.Fields("FormListBtnID").Value)
            oRow("2") = 3
            oRow("3") = G_objService.SB_MyTrim(oRs.Fields("BtnCaption").Value)
            ' For example, a stored value of 40 and a bit index of 3 gives 40 And 8 = 8, which is
            ' nonzero, so the result is 1. A bit index of 0 gives 40 And 1 = 0, so the result is
            ' 0.
            oRow("5") = IIf((GetPrevilige(oPrv, G_objService.SB_MyVal(oRs.Fields("PrvBtnValIdx").Value)) And GetPreviligeValue(G_objService.SB_MyVal(oRs.Fields("PrvBtnBitIdx").Value))) = 0, 0, 1)
            ' The caption is chosen from column 5, so column 5 must be filled before this line
            ' runs.
            oRow("4") = G_objService.DB_GetFieldCaption(IIf(oRow("5") = 0, 50261408, 50261409))
            oRow("6") = G_objService.SB_MyTrim(oRs.Fields("PrvBtnValIdx").Value)
            oRow("7") = G_objService.SB_MyTrim(oRs.Fields("PrvBtnBitIdx").Value)
            oRs.MoveNext()
        End While
        CtlListViewMy1.CaptionString = "编号[0/0],Type[0/0],按钮[2800/0],权限[600/2],Prv[0/0],Val[600/2],Bit[600/2]"
        CtlListViewMy1.SetData(oData, False)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Init
        '
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必须的
        '不要使用代码编辑器修改它。
        '
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Reads the permission value at the given index from the holder passed in. This page has no
    ''' holder field of its own.
    ''' </summary>
    Public Function GetPrevilige(ByRef oPrv As Fennoza.AWSysPrevlige.SysPrevilige, _
                                    ByVal lPrvIdx As Long) As Long

        GetPrevilige = oPrv.PrvValue(lPrvIdx)


    End Function

    ''' <summary>
    ''' Returns 2 to the power lBit as a Long; for example, 5 gives 32. A negative lBit leaves the
    ''' result at its default of 0.
    ''' </summary>
    Public Function GetPreviligeValue(ByVal lBit As Long) As Long
        If lBit > -1 Then
            ' Math.Pow returns a Double, which Option Strict Off lets convert implicitly to the
            ' Long result.
            GetPreviligeValue = Math.Pow(2, lBit)
        End If
    End Function

End Class
