' Holds one production outbound line in private fields behind plain properties, then writes it as
' a new MMSOutItem row. SetService must succeed first, because SaveToDB uses G_objService both for
' the insert and to build the MMSInItem that rechecks the stock line. ClearData, called by the
' constructor, sets the starting values, so an unfilled line saves with -1 links, zero amounts and
' empty text.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' 生产出库明细 (MMSOutItem): one outbound line per allocation detail of an MMS plan, tied to the
''' stock line (InItemID) it leaves from. MMSOutPreMain.MakeToOutMain fills and inserts it.
''' </summary>
Public Class MMSOutItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Only SaveToDB writes this, replacing the earlier text rather than appending to it;
    ''' ErrorMessage returns it.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Stays -1 until SaveToDB stores the key the database made; no property exposes it.
    ''' </summary>
    Private lOutItemID As Integer
    Private lOutMainID As Integer
    Private lOutPreItemID As Integer
    Private lInItemID As Integer
    Private lOutItemType As Integer
    Private strOutItemCargoNo As String
    Private strOutItemColor As String
    Private cOutItemQty As Decimal
    Private cOutItemPri As Decimal
    Private cOutItemAmount As Decimal
    Private strOutItemPackge As String

    Public Sub New()
        ' Makes the strings empty and the IDs -1, so a fresh line sends empty strings rather than
        ' Nothing to the insert.
        ClearData()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is taken only while its connection is open; on False any earlier
        ' G_objService is kept.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(ByVal Value As Integer)
            lOutMainID = Value
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            lOutPreItemID = Value
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            lInItemID = Value
        End Set
    End Property

    Public Property OutItemType() As Integer
        Get
            Return lOutItemType
        End Get
        Set(ByVal Value As Integer)
            lOutItemType = Value
        End Set
    End Property

    Public Property OutItemCargoNo() As String
        Get
            Return strOutItemCargoNo
        End Get
        Set(ByVal Value As String)
            strOutItemCargoNo = Value
        End Set
    End Property

    Public Property OutItemColor() As String
        Get
            Return strOutItemColor
        End Get
        Set(ByVal Value As String)
            strOutItemColor = Value
        End Set
    End Property

    Public Property OutItemQty() As Decimal
        Get
            Return cOutItemQty
        End Get
        Set(ByVal Value As Decimal)
            cOutItemQty = Value
        End Set
    End Property

    Public Property OutItemPri() As Decimal
        Get
            Return cOutItemPri
        End Get
        Set(ByVal Value As Decimal)
            cOutItemPri = Value
        End Set
    End Property

    Public Property OutItemAmount() As Decimal
        Get
            Return cOutItemAmount
        End Get
        Set(ByVal Value As Decimal)
            cOutItemAmount = Value
        End Set
    End Property

    Public Property OutItemPackge() As String
        Get
            Return strOutItemPackge
        End Get
        Set(ByVal Value As String)
            strOutItemPackge = Value
        End Set
    End Property

    '新增一行出库明细(编号由数据库产生),并重算所出库存行的出库数量
    Public Function SaveToDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The connection is checked again at save time, so a dropped link gives this message
        ' rather than a failed insert.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        ' The ten values bind to the ? markers in column order. SubParaInsertID hands back the new
        ' key, and any value below 1 counts as failure.
        lOutItemID = SubParaInsertID(G_objService, "Insert Into MMSOutItem (OutMainID,OutPreItemID,InItemID,OutItemType,OutItemCargoNo,OutItemColor,OutItemQty,OutItemPri,OutItemAmount,OutItemPackge) Values (?,?,?,?,?,?,?,?,?,?)",
            lOutMainID, lOutPreItemID, lInItemID, lOutItemType, strOutItemCargoNo, strOutItemColor, cOutItemQty, cOutItemPri, cOutItemAmount, strOutItemPackge)
        If lOutItemID < 1 Then
            strErrorMsg = "新增数据错误!"
            Return False
        End If
        ' The stock line is rechecked only after the insert, so its totals can include this new
        ' line; SaveToDB's result depends only on the insert.
        Dim objInItem As New MMSInItem
        objInItem.SetService(G_objService)
        objInItem.CheckTotal(lInItemID)
        Return True
    End Function

    ''' <summary>
    ''' IDs go to -1, the type and the three amounts to 0, and the text fields to empty strings.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lOutItemID = -1
        lOutMainID = -1
        lOutPreItemID = -1
        lInItemID = -1
        lOutItemType = 0
        strOutItemCargoNo = ""
        strOutItemColor = ""
        cOutItemQty = 0
        cOutItemPri = 0
        cOutItemAmount = 0
        strOutItemPackge = ""
    End Sub
End Class
