Option Explicit On
Option Strict On
Imports CalvoBex
Imports AlleVel

Imports Fennoza
Imports Fennoza.AWTruckMain
Imports Fennoza.AWTruckBase
Partial Class TMSSubOPChgStkType
    Inherits WelraVio.SysPageBase
    Public strFunExec As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The trimmed FunExec request value is kept in public strFunExec.
        strFunExec = G_objService.SB_MyTrim(Request("FunExec"))

        ' Resets the stock type to 1 on every load, postbacks included, because there is no
        ' IsPostBack check.
        ctStockItemStkType.Value = 1


        ' Save runs the client-side DoOK() function.
        BtnSave.ClickFunction = "DoOK()"
    End Sub

End Class
