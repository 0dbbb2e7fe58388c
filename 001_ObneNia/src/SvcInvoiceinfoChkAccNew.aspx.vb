Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS.FileSystem
Imports NPOI.HPSF

Imports NPOI.HSSF.Extractor
Imports NPOI.SS.UserModel

Imports CalvoBex.Utilities


Imports Fennoza.AWFinMain
Imports Fennoza.AWSysWeb
Imports CalvoBex.BaseClass
Imports DorneZo
Imports CalvoBex.PureClass
Imports SelveLio

Partial Public Class SvcInvoiceinfoChkAccNew
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds page state for the newer invoice page, which adds an invoice-base object and a string
    ''' form of the statement ID beside the integer one.
    ''' </summary>
    Public oInvo As New SvcInvoice
    Public oInvoBase As New SvcInvoiceBase
    Public oHBL As New SvcCBPartBill
    ''' <summary>
    ''' Kept beside lChkAccID, so the statement ID exists here both as text and as an integer.
    ''' </summary>
    Public strChkAccID As String
    Public lChkAccID As Int32
    Public lCDType As Int32
    Public strFeeIDs As String
    Public lOK As Int32 = -1
    Public strName As String = ""

    ''' <summary>
    ''' Calls the inherited PageChkPrvObject with 0 and oInvo, the invoice object created when the
    ''' page is constructed.
    ''' </summary>
    Private Sub PrvCheck()
        Me.PageChkPrvObject(0, oInvo)
    End Sub

End Class
