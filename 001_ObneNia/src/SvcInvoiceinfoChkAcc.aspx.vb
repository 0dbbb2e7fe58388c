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

Partial Public Class SvcInvoiceinfoChkAcc
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds page state for issuing invoices from a checked statement: invoice and partial-bill
    ''' objects created with the page, plus the statement ID, a type code and a fee ID string.
    ''' </summary>
    Public oInvo As New SvcInvoice
    Public oHBL As New SvcCBPartBill
    Public lChkAccID As Int32
    Public lCDType As Int32
    Public strFeeIDs As String
    ''' <summary>
    ''' Starts at -1 rather than zero.
    ''' </summary>
    Public lOK As Int32 = -1
    Public strName As String = ""

End Class
