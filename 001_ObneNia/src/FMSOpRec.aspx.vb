Imports WelraVio
''' <summary>
''' Each of the twelve entry rows is one CtlConst, one CtlDate and one CtlMT field, with one save
''' button below them.
''' </summary>
Public Class FMSOpRec
    Inherits WelraVio.SysPageBase


#Region "web generate"


    ''' <summary>
    ''' Each WithEvents field binds to the markup control whose ID equals its name, so renaming only
    ''' one side leaves that field Nothing at run time.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' The suffixes within a declared triple differ (Ctlconst1, CtlDate2, CtlMT5), so check the
    ''' markup layout before treating a shared number as a shared row.
    ''' </summary>
    Protected WithEvents Ctlconst1 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate2 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT5 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst2 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate3 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst4 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate4 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT2 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst5 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate5 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT3 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst3 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT4 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst6 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate6 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT6 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst7 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate7 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT7 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst8 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate8 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT8 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst9 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate9 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT9 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst10 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate10 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT10 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst11 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate11 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT11 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst12 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate12 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT12 As WelraVio.CustomControls.CtlMT
    ''' <summary>
    ''' The save button is an HtmlInputButton, so its server-side click arrives as ServerClick, not
    ''' Click.
    ''' </summary>
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

#End Region
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As Object

    ''' <summary>
    ''' Runs on Init, before Load, and calls InitializeComponent, whose empty body changes no state.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: WebForm Designer required method call
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Bound through its Handles clause rather than AddHandler; its empty body leaves every row as
    ''' the markup defines it, on first request and on postback alike.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#End Region


End Class
