Partial Public Class FMSJOBStatusType
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Each request gets a new service object; ShowFrObj copies its values into the controls and
    ''' SaveToObj copies the controls back into it, so it carries the page's state between those two
    ''' steps.
    ''' </summary>
    Protected oHBL As New DorneZo.SvcHBill
    ''' <summary>
    ''' Starts at 0; the Im and ImHJ pages declare the same three public fields with the same
    ''' defaults.
    ''' </summary>
    Public lOK As Int32 = 0
    Public lMainKey As Int32
    Public finlg As Int32

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    ''' <summary>
    ''' InitializeComponent is empty, so this handler adds nothing to the base page's Init.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oHBL.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If oHBL.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oHBL.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        If oHBL.LoadFromDB(lMainKey) Then
            SaveToObj()
            If oHBL.SaveToDB() Then lOK = 1
        End If
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & oHBL.ErrorMessage
    End Sub

    ''' <summary>
    ''' Copies six values from oHBL into the controls, so oHBL must already hold the job's data
    ''' before this runs or the controls show its defaults.
    ''' </summary>
    Private Sub ShowFrObj()
        With oHBL
            ' Shown only: SaveToObj has no matching assignment, so edits to ctStatusHBillType
            ' never reach oHBL.
            ctStatusHBillType.Value = .StatusHBillType
            ctPlanFlag.Value = .PlanFlag
            ctCustomRelFlag.Value = .CustomRelFlag
            ctOverFlag.Value = .OverFlag
            ctIOType.Value = .IOType
            ctFinFlag.Value = .FinFlag
        End With
    End Sub

    ''' <summary>
    ''' Writes five control values back into oHBL, overwriting what ShowFrObj showed;
    ''' StatusHBillType is left as it was.
    ''' </summary>
    Private Sub SaveToObj()
        With oHBL
            .PlanFlag = ctPlanFlag.Value
            .CustomRelFlag = ctCustomRelFlag.Value
            .OverFlag = ctOverFlag.Value
            .IOType = ctIOType.Value
            .FinFlag = ctFinFlag.Value
        End With
    End Sub
End Class
Partial Public Class FMSJOBStatusTypeIm
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' This class declares its controls in the class itself, and has ctChFlag where
    ''' FMSJOBStatusType has ctPlanFlag.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctStatusHBillType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctIOType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctChFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctCustomRelFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctOverFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Same role as in FMSJOBStatusType: ShowFrObj reads it and SaveToObj writes it.
    ''' </summary>
    Protected oHBL As New DorneZo.SvcHBill
    Public lMainKey As Int32
    Public lOK As Int32 = 0
    Public finlg As Int32

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oHBL.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If oHBL.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oHBL.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        If oHBL.LoadFromDB(lMainKey) Then
            SaveToObj()
            If oHBL.SaveToDB() Then lOK = 1
        End If
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & oHBL.ErrorMessage
    End Sub

    ''' <summary>
    ''' Same mapping as FMSJOBStatusType.ShowFrObj, except that ChFlag replaces PlanFlag.
    ''' </summary>
    Private Sub ShowFrObj()
        With oHBL
            ctStatusHBillType.Value = .StatusHBillType
            ctChFlag.Value = .ChFlag
            ctCustomRelFlag.Value = .CustomRelFlag
            ctOverFlag.Value = .OverFlag
            ctIOType.Value = .IOType
            ctFinFlag.Value = .FinFlag
        End With
    End Sub

    ''' <summary>
    ''' Writes ChFlag instead of PlanFlag; as in the other pages, StatusHBillType is not written
    ''' back.
    ''' </summary>
    Private Sub SaveToObj()
        With oHBL
            .ChFlag = ctChFlag.Value
            .CustomRelFlag = ctCustomRelFlag.Value
            .OverFlag = ctOverFlag.Value
            .IOType = ctIOType.Value
            .FinFlag = ctFinFlag.Value
        End With
    End Sub
End Class
Partial Public Class FMSJOBStatusTypeImHJ
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Declares the same controls and fields as FMSJOBStatusTypeIm.
    ''' </summary>
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents ctStatusHBillType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctChFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctIOType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctCustomRelFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctOverFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctFinFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Same role as in the other two pages: ShowFrObj reads it and SaveToObj writes it.
    ''' </summary>
    Protected oHBL As New DorneZo.SvcHBill
    Public lMainKey As Int32
    Public lOK As Int32 = 0
    Public finlg As Int32

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oHBL.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If oHBL.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oHBL.ErrorMessage
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        If oHBL.LoadFromDB(lMainKey) Then
            SaveToObj()
            If oHBL.SaveToDB() Then lOK = 1
        End If
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & oHBL.ErrorMessage
    End Sub

    ''' <summary>
    ''' Same mapping as FMSJOBStatusTypeIm.ShowFrObj, so a change to one page's field list must be
    ''' repeated in the other.
    ''' </summary>
    Private Sub ShowFrObj()
        With oHBL
            ctStatusHBillType.Value = .StatusHBillType
            ctChFlag.Value = .ChFlag
            ctCustomRelFlag.Value = .CustomRelFlag
            ctOverFlag.Value = .OverFlag
            ctIOType.Value = .IOType
            ctFinFlag.Value = .FinFlag
        End With
    End Sub

    ''' <summary>
    ''' Copies the same five values as FMSJOBStatusTypeIm.SaveToObj, leaving StatusHBillType
    ''' unchanged.
    ''' </summary>
    Private Sub SaveToObj()
        With oHBL
            .ChFlag = ctChFlag.Value
            .CustomRelFlag = ctCustomRelFlag.Value
            .OverFlag = ctOverFlag.Value
            .IOType = ctIOType.Value
            .FinFlag = ctFinFlag.Value
        End With
    End Sub
End Class
