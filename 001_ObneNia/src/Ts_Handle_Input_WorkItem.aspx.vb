Imports CalvoBex.SysConst
Imports Microsoft.VisualBasic
Imports CalvoBex
Imports Fennoza.RenveTor
Imports Fennoza.AWWMSMain
Imports Fennoza.SysInterface

Partial Public Class WMSWorkerGroupInputItem
    Inherits WelraVio.SysPageBase


#Region ""

    ''' <summary>
    ''' lMainID is written into every saved row as WKMainID and is the key MakePersonWorkerCount
    ''' spreads the worker count over. lOBLID becomes each saved row's OrderBillID.
    ''' </summary>
    Public lMainID As Integer
    Public lSubID As Integer
    Public lOBLID As Integer
    Public lHBLID As Integer
    Public lQty As Integer
    Public lPackageQty As Integer
    Public lPalletCount As Integer
    Public cWT, cVOL As Decimal
    Public lPriCustomerID As Integer
    Public lInMainID As Integer
    Public lOutMainID As Integer
    Public lFeeType As Integer
    Public lFromType As Integer
    Public strWorkerGroupNo, strCustomerNo As String
    ''' <summary>
    ''' lOK becomes 1 only after SaveFeeToDB has returned in BtnSave_ServerClick.
    ''' </summary>
    Public lOK As Integer = 0
    Public lWorkLoad As Integer = 0
    Public oOBL As New AWSvcMain.SvcCBWholeBill
    ''' <summary>
    ''' num counts grid rows that have a non-empty WorkPersonNo. Count adds to it without resetting
    ''' it, so each call on the same page instance raises it again.
    ''' </summary>
    Public num As Integer = 0

#End Region

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' lType is copied into every saved row as WKInnerType.
    ''' </summary>
    Dim lType As Integer
    Public nmAmount As Decimal = 0

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

#End Region

#Region ""
    ''' <summary>
    ''' Saving runs before the close script is written, so if SaveFeeToDB throws, lOK stays 0 and
    ''' the window is not closed.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        SaveFeeToDB()
        lOK = 1
        Response.Write("<script>window.close();</script>")
    End Sub

#End Region

#Region "保存数量明细"

    ''' <summary>
    ''' Saves each grid row as a WMSUseWorker, then clears the grid. When a distribution type is
    ''' chosen, it also spreads the total worker count over lMainID.
    ''' </summary>
    Private Sub SaveFeeToDB()
        Dim obj As Fennoza.AWWMSMain.WMSUseWorker
        Count()
        ' One WMSUseWorker instance is created before the loop and refilled for every row, so a
        ' column missing from the grid leaves the previous row's value in place. The same instance
        ' is used again afterwards for MakePersonWorkerCount, even when the grid has no rows.
        obj = New Fennoza.AWWMSMain.WMSUseWorker
        obj.SetService(Me.G_objService)
        For kk As Integer = 0 To Me.CtlGridEdit1.Rows - 1
            obj.ObjStatus = SysObjStatusConstants.active
            obj.MakingDate = Now
            obj.MakingPersonNo = Me.G_objService.LG_GetParaStr(SysParaConstants.UserNo)
            ' Each column is looked up by name and copied only when CvtColNameToIdx returns zero
            ' or more, so a grid without a given column still saves its other fields.
            If Me.CtlGridEdit1.CvtColNameToIdx("ProjectNo") >= 0 Then obj.RepairNameC = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("ProjectNo"))
            If Me.CtlGridEdit1.CvtColNameToIdx("TsWorkType") >= 0 Then obj.WorkerType = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("TsWorkType"))
            If Me.CtlGridEdit1.CvtColNameToIdx("TsPrice") >= 0 Then obj.WorkerCount = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("TsPrice"))
            If Me.CtlGridEdit1.CvtColNameToIdx("WorkPersonNo") >= 0 Then obj.WorkerNo = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("WorkPersonNo"))
            If Me.CtlGridEdit1.CvtColNameToIdx("TotalWorkerCount") >= 0 Then obj.TotalWorkerCount = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("TotalWorkerCount"))
            If Me.CtlGridEdit1.CvtColNameToIdx("TsWorkNote") >= 0 Then obj.WorkerNote = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("TsWorkNote"))
            If Me.CtlGridEdit1.CvtColNameToIdx("ObjectNo") >= 0 Then obj.ObjectNo = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("ObjectNo"))
            If Me.CtlGridEdit1.CvtColNameToIdx("SectionNo") >= 0 Then obj.DepartmentNo = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("SectionNo"))
            If Me.CtlGridEdit1.CvtColNameToIdx("TotalAmount") >= 0 Then obj.TotalAmount = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("TotalAmount"))
            If Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice") >= 0 Then obj.UnitPrice = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("UnitPrice"))
            If Me.CtlGridEdit1.CvtColNameToIdx("WorkHour") >= 0 Then obj.RepairHour = Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("WorkHour"))
            obj.WKInnerType = lType
            obj.WKMainID = lMainID
            obj.WorkGroup = Me.mtWorkerGrpNo.Value
            obj.UnitType = Me.ctJobUnitType.Value
            ' ObjStatus was set to active a few lines above, so rows take the Else branch. There a
            ' row is saved only when its WorkerNo is non-empty, so a blank trailing row is
            ' skipped.
            If obj.ObjStatus <> SysObjStatusConstants.active Then
                obj.OrderBillID = lOBLID
                If Me.CtlGridEdit1.CvtColNameToIdx("WorkerGroupNo") > 0 Then
                    If obj.SaveToDB Then

                    End If
                End If

            Else
                If Len(obj.WorkerNo) > 0 Then
                    obj.OrderBillID = lOBLID
                    If obj.SaveToDB Then

                    End If
                End If
            End If
        Next kk
        ' The grid is cleared only after every row has been handed to SaveToDB.
        Me.CtlGridEdit1.ClearGridCtl(0)
        ' A distribution type of 0 skips MakePersonWorkerCount. Any other value passes lMainID,
        ' nmTotalWorkerCount and the type to it.
        If ctDistributeType.Value <> 0 Then
            obj.MakePersonWorkerCount(lMainID, nmTotalWorkerCount.Value, ctDistributeType.Value)
        End If
    End Sub

#End Region

#Region ""

    ''' <summary>
    ''' Count walks every grid row and adds one to num per non-empty WorkPersonNo. For example, rows
    ''' "P01", "" and "P02" add 2.
    ''' </summary>
    Private Sub Count()
        For kk As Integer = 0 To Me.CtlGridEdit1.Rows - 1
            If Me.CtlGridEdit1.CellData(kk, Me.CtlGridEdit1.CvtColNameToIdx("WorkPersonNo")).ToString <> "" Then
                num = num + 1
            End If
        Next
    End Sub

#End Region

End Class
